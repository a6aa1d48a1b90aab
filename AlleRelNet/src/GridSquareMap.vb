' Draws a map of 4-character grid squares around a centre square for the focus radio's band and
' colours each square as worked, spotted or not yet worked. BuildTLPs sizes the map to the form
' and walks from the centre to the top-left square, and BuildGridMapTLP creates one label per
' square and one Mults entry per label. ShowMults fills those entries in a fixed order: expected
' squares from the admin table, then worked squares from the log, then squares from cluster spots.
' SetGridColors turns each entry into a back colour, either straight away or after a one-second
' timer. Contact and spot events update Mults in place, and GridCellMouseDown tunes a radio to a
' spotted square.
Namespace AlleRel.Net
Friend Class GridSquareMap
    Inherits MultsByBand

    ''' <summary>
    ''' Every label made by BuildGridMapTLP is kept here so the next rebuild can unhook its
    ''' MouseDown handler and dispose it before making new ones.
    ''' </summary>
    Friend GridMapLabelsListForCleanup As New NorveNix.SimplifiedConcurrentList(Of Label)
    ''' <summary>
    ''' Total rows and columns of the map, set by BuildTLPs as 2*n+1 so the centre square sits in
    ''' the middle cell.
    ''' </summary>
    Private GridMapRows As Integer
    Private GridMapColumns As Integer

    ''' <summary>
    ''' Single shared form; FormClosing sets it back to Nothing so the next GetInstance builds a
    ''' fresh form.
    ''' </summary>
    Private Shared _instance As GridSquareMap = Nothing

    ''' <summary>
    ''' Creates the form on first use and returns the same object until the form closes.
    ''' </summary>
    Public Shared Function GetInstance() As GridSquareMap
        If _instance Is Nothing Then
            _instance = New GridSquareMap()
        End If
        Return _instance
    End Function

    Private Sub New()
        MultMenuStrip.Renderer = New SharedCode.MyRenderer()
    End Sub
    ''' <summary>
    ''' Order matters: stn_SpotsRefreshed zeroes every square and calls ShowMults again, so the
    ''' colours SetGridColors paints come from a full rebuild of expected, worked and spotted
    ''' states.
    ''' </summary>
    Friend Overrides Sub RefreshGrids()
        Dim sw As New Stopwatch
        sw.Start()
        ShowMults()
        ShowCaption()
        stn_SpotsRefreshed()
        SetGridColors()

    End Sub
    Friend Overrides Sub FormLoad()
        Name = "GridSquareMap"
        WindowName = "Grid Square - Current Band & Mode"
        ' MultType is the property name read by CallByName on Contact and PacketSpot, and its
        ' first nine upper-case characters select the admin lookup rows.
        MultType = "GridSquare"
        ' A centre shorter than four characters falls back to the station's own grid; if that is
        ' also short, BuildTLPs shows the warning instead of a map.
        If Len(GridCenter) < 4 Then GridCenter = Station.GridSquare
    End Sub

    ''' <summary>
    ''' An edit can move a contact to another square, so squares marked worked are cleared and the
    ''' log is queried again rather than patched.
    ''' </summary>
    Friend Overrides Sub stn_ContactChanged(ByRef c As Contact)
        If (IsCurrentBand(c.Freq)) Then
            ' Only contacts with a non-empty grid can change the map; the first four characters
            ' are the square key.
            If Microsoft.VisualBasic.Left(CType(CallByName(c, MultType, vbGet), String), 4).Length <> 0 Then
                ResetWorkedCellsToUnworked()
                ShowMults()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deleting a contact on the current band may leave a square unworked, so the worked marks are
    ''' rebuilt from the log.
    ''' </summary>
    Friend Overrides Sub stn_ContactDeleted(ByRef Callsign As String, ByRef Freq As Double, ByRef Mode As String)
        If (IsCurrentBand(Freq)) Then
            ResetWorkedCellsToUnworked()
            ShowMults()
        End If
    End Sub

    ''' <summary>
    ''' Marks the logged contact's square as worked at once so the map does not wait for the next
    ''' log query.
    ''' </summary>
    Friend Overrides Sub stn_ContactLogged(ByVal c As Contact)
        If IsCurrentBand(c.Freq) Then
            Dim mult As String = CType(CallByName(c, MultType, vbGet), String)
            mult = Microsoft.VisualBasic.Left(mult, 4)
            If mult.Length <> 0 Then
                If Mults.Keys.Contains(mult) Then
                    ' The square is marked straight away without a log query, but only for a mode
                    ' the log query (ModeSQL) counts. Only squares on the map are touched.
                    If IndexforMode(c.Mode) >= 0 Then Mults(mult)(0) = 1
                    ' Runs even when the mode check above leaves the entry unchanged, so the map
                    ' is repainted from whatever Mults holds.
                    SetGridColors()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears every state (worked, spotted, expected) to 0 before ShowMults rebuilds all of them;
    ''' only array contents change, so iterating the dictionary stays valid.
    ''' </summary>
    Friend Overrides Sub stn_SpotsRefreshed()
        For Each mult In Mults
            Mults(mult.Key)(0) = 0
        Next
        ShowMults()


    End Sub

    ''' <summary>
    ''' Layout is suspended while all spots are ingested, because each spot that changes a square
    ''' repaints the whole map.
    ''' </summary>
    Friend Overrides Sub stn_StationSpotted(spots As IEnumerable(Of PacketSpot))

        SharedCode.DoWhileSuspendLayout(Me, Sub()
                                                NorveNix.SharedCode.ForEach(spots, AddressOf IngestArraySpot)

                                            End Sub)

    End Sub


    ''' <summary>
    ''' Left-click tunes a radio to a spot for the clicked square; right-click only stores the
    ''' square for the context menu.
    ''' </summary>
    Friend Sub GridCellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim gridLabel As Label = CType(sender, Label)
        Dim normalized As String = ""
        Try
            ' The normalized text is 4 digit grid without a field. like DM13
            normalized = Microsoft.VisualBasic.Left(gridLabel.Text, 2) & Microsoft.VisualBasic.Right(gridLabel.Text, 2)
            ' Left 2 plus Right 2 drops any separator, so "DM-13" becomes "DM13", the same form as
            ' the label tags and Mults keys.
            normalized = normalized.Trim()
            Dim tradioVar As RadioInterface
            Select Case e.Button
                Case Windows.Forms.MouseButtons.Left
                    If normalized.Trim().Length < 4 Then
                        Exit Sub
                    End If
                    If Mults.Keys.Contains(normalized) Then
                        ' Only spotted squares proceed: spotted ones hold -MultCount (for example
                        ' -1 or -2), while 0, 1 and the expected marker -10 mean there is no spot
                        ' to tune to.
                        If Mults.Item(normalized)(0) > -1 OrElse Mults.Item(normalized)(0) = -10 Then
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                    ' Prefers a spot on the focus radio's band and mode and falls back to the
                    ' newest spot for the square on any band.
                    Dim cp As PacketSpot = PacketManager.FindMultOnThisBand(MultType, normalized, Station.ActiveRadio.Band(), Station.ActiveRadio.Mode)
                    If cp Is Nothing Then
                        cp = PacketManager.FindLatestMult(MultType, normalized)
                    End If
                    If cp Is Nothing Then
                        ' The box closes itself after 2000 ms and is placed at the form's centre;
                        ' the status line repeats the message.
                        Dim msgBox = New CustomMessageBox("Mult Not Found", "Couldn't find mult " & normalized & " on this band ", "Ok", "", "", Me)
                        msgBox.AutoCloseMsec = 2000
                        msgBox.x = CInt(Me.Left + Me.Width / 2)
                        msgBox.y = CInt(Me.Top + Me.Height / 2)
                        msgBox.Show()
                        AlleRelCommon.ShowStatus("Couldn't find mult on this band", False, False, 1, False)
                        Exit Sub
                    End If

                    ' In SO2R the spot goes to the inactive radio unless the two radios are on
                    ' different bands, in which case it goes to whichever radio is already on the
                    ' spot's band.
                    If AlleRelCommon.IsSO2R Then
                        With AlleRelCommon.Station
                            Dim f As Double = cp.Freq
                            tradioVar = .InActiveRadio
                            If .leftRadio.Band <> .rightRadio.Band Then
                                If BandFor(f) = .rightRadio.Band Then tradioVar = .rightRadio
                                If BandFor(f) = .leftRadio.Band Then tradioVar = .leftRadio
                            End If
                            tradioVar.QsyMainReceiver(cp, True)
                            ' With follow-spot on, focus moves only when the spot's band is the
                            ' inactive radio's band; radio 1 is focused through the main entry
                            ' window, the other through the SO2R window.
                            If AlleRelCommon.IsSo2rFollowSpot Then
                                If BandFor(f) = .InActiveRadio.Band Then
                                    If tradioVar.RadioNr = 1 Then
                                        AlleRelCommon.MainEntryWindow.SwapFocus(True, -1)
                                    Else
                                        AlleRelCommon.SO2RWindow.SwapFocus(True, -1)
                                    End If
                                End If
                            End If
                        End With
                    Else
                        AlleRelCommon.Station.FocusRadio().QsyMainReceiver(cp, True)
                    End If

                Case Windows.Forms.MouseButtons.Right


                    ' Stored for the context menu: SetContextMenuVisibility enables items by it
                    ' and the rover QTH item writes it to the station.
                    SelectedMult = normalized

            End Select

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try


    End Sub

    ''' <summary>
    ''' Does nothing here, because the square labels are created in BuildGridMapTLP.
    ''' </summary>
    Friend Overrides Sub ReadLabels()
    End Sub


    Friend Overrides Sub SortMultList()
    End Sub

    ''' <summary>
    ''' The timer is one-shot: ShowMults arms it for 1000 ms and the tick stops it before
    ''' repainting, so colours follow the data about a second later.
    ''' </summary>
    Friend Overrides Sub ReShowMultsTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReshowMultsTimer.Tick
        ReshowMultsTimer.Stop()
        SetGridColors()
    End Sub

    Friend Overrides Sub SetContextMenuVisibility()
        ' Enabled only after a right-click has stored a square in SelectedMult.
        ShowCallsWorkedToolStripMenuItem.Enabled = SelectedMult.Length > 0
        If Station.CurrentContestInstance.IsRoverMode Then
            SetRoverQTHToolStripMenuItem.Enabled = True
        Else
            SetRoverQTHToolStripMenuItem.Enabled = False
        End If
        ShowZonesCountriesToolStripMenuItem.Enabled = False
        ShowBeamHeadingToGridMenuItem.Visible = True
        ShowBeamHeadingToGridMenuItem.Enabled = True
    End Sub

    ''' <summary>
    ''' Drops the shared reference so GetInstance will not return a closed form.
    ''' </summary>
    Private Sub GridSquareMults_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        _instance = Nothing
    End Sub

    ''' <summary>
    ''' Moves the rover to the right-clicked square: grid and coordinates come from the square, the
    ''' station row is saved, and all spots are re-spotted against the new location.
    ''' </summary>
    Private Sub SetRoverQTHToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetRoverQTHToolStripMenuItem.Click
        Station.RoverQTH = SelectedMult
        Station.GridSquare = SelectedMult
        Station.Latitude = LatFromGrid(SelectedMult)
        Station.Longitude = LongFromGrid(SelectedMult)
        Station.ToRow()
        PacketManager.ReSpotAll()
    End Sub

    ''' <summary>
    ''' Rebuilds Mults values in three passes, each able to overwrite the one before: -10 for
    ''' expected squares, 1 for worked squares, then -MultCount for spotted squares that are not
    ''' worked. It does not clear earlier 1 values itself; callers use ResetWorkedCellsToUnworked or
    ''' stn_SpotsRefreshed first.
    ''' </summary>
    Friend Overrides Sub ShowMults()
        ' The static flag persists across calls and makes a nested call return at once, because
        ' DoEvents and ReleaseControl below can let other events run during the query. It is reset
        ' in Finally, so a failure does not leave it stuck.
        Static InShowMults As Boolean = False
        Dim Count As Integer
        Count = 0

        ' With no panel built yet there are no keys in Mults to mark.
        If (UBound(Panels) = -1) Then
            Exit Sub
        End If
        If InShowMults Then
            Exit Sub
        End If
        InShowMults = True

        Dim sqlstring As String
        Try
            Dim Context = "NotCW"
            AlleRelCommon.ReleaseControl(Context, False)
            ' AddExpectedMults runs first so the worked pass below overwrites -10 with 1 for
            ' squares that are both expected and worked.
            AddExpectedMults()
            ' Reads distinct 4-character squares from claimed QSOs on the focus radio's band, with
            ' ModeSQL adding the mode filter, so each worked square normally comes back once.
            sqlstring = String.Format("SELECT distinct {0}, band, mode from dxlog where GridSquare <> '' and ", "substr(GridSquare,1,4)")
            sqlstring &= Station.CurrentContest.ClaimedQSOSQLWhereString
            sqlstring &= " and band = " & uNum(BandFor(Station.FocusRadio.Frequency))
            sqlstring &= ModeSQL()
            sqlstring &= " Order by substr(Gridsquare, 1,4)"
            Using reader As SQLite.SQLiteDataReader = AlleRelCommon.DXLogDb.ExecuteQuery(sqlstring)
                While reader.Read()
                    ' Rows whose square is not on the current map are counted but leave Mults
                    ' unchanged.
                    If Trim$(NullsOk(reader.Item(0))).Length <> 0 Then
                        If Mults.Keys.Contains(CType(reader.Item(0), String)) Then
                            Mults.Item(CType(reader.Item(0), String))(0) = 1
                        End If
                        Count += 1
                        ' Every 100 rows the UI is pumped so a long log does not freeze the form;
                        ' the reentrancy flag keeps this from nesting ShowMults.
                        If (Count Mod 100 = 0) Then
                            Application.DoEvents()
                        End If
                    End If
                End While
            End Using

            ' Spots come last so they only mark squares still below 1, leaving worked squares as
            ' 1.
            SetAllTelnetMults()

            ReshowMultsTimer.Interval = 1000
            ReshowMultsTimer.Enabled = True
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        Finally
            InShowMults = False
        End Try

    End Sub

    ''' <summary>
    ''' This iterates through the admin database and adds the possible values, so we can show what is NOT worked
    ''' </summary>
    Friend Overrides Sub AddExpectedMults()

        Try
            ' The band value is matched as text inside each row's Key, so a row with an empty Key
            ' counts on every band and a row whose Key contains "144" counts when the band is 144.
            Dim band As Single = BandFor(Station.FocusRadio.Frequency)
            ' The lookup type is the first nine characters of the upper-cased MultType.
            Using reader = AlleRelCommon.AdminDb.LookupTable.SelectByType(Microsoft.VisualBasic.Left(MultType.ToUpperInvariant, 9), "", "")

                While reader.Read()
                    If Trim$(NullsOk(reader.Item("Abbreviation"))).Length = 0 Then
                    Else
                        ' Abbreviation is Grid-4 Letters in this case
                        If Mults.Keys.Contains(CType(reader.Item("Abbreviation"), String)) Then
                            ' Only squares already on the map are marked, so rows for squares
                            ' outside the visible area are ignored.
                            If NullsOk(reader.Item("Key")).ToString.Trim.Length = 0 OrElse InStr(CType(reader.Item("Key"), String), CStr(band), vbBinaryCompare) > 0 Then
                                Mults.Item(CType(reader.Item("Abbreviation"), String))(0) = -10 'Possible' but not worked yet
                            End If

                        End If
                    End If

                End While

            End Using

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")

        End Try
    End Sub

    ''' <summary>
    ''' Does nothing here, because this map always rebuilds all squares through the no-argument
    ''' ShowMults.
    ''' </summary>
    Friend Overrides Sub ShowMults(ByRef c As Contact)

    End Sub

    ''' <summary>
    ''' Marks every usable spot on the focus band: the square's entry becomes -MultCount, so a spot
    ''' with MultCount 2 gives -2 and the multi-mult colour.
    ''' </summary>
    Friend Sub SetAllTelnetMults()
        Dim tlist As List(Of PacketSpot) = PacketManager.AllMults
        Dim curBand = BandFor(Station.FocusRadio.Frequency)
        Dim Count = 0
        Dim normalized As String
        For Each packetspot In tlist
            With packetspot
                ' Off-band spots are skipped before counting, so the ReleaseControl interval below
                ' counts only spots on the current band.
                If curBand <> BandFor(.Freq) Then
                Else
                    Count += 1
                    If Count Mod 150 = 0 Then
                        Dim Context = "NotCW"
                        AlleRelCommon.ReleaseControl(Context, False)
                    End If

                    ' Dupes, busted or busy spots, the station's own call, beacons ending in "/B"
                    ' and non-mults are each skipped in turn by the empty branches.
                    If .IsDupe Then
                    ElseIf .IsBustedSpot Then
                    ElseIf .IsBusy Then
                    ElseIf .IsMyCall Then
                    ElseIf Microsoft.VisualBasic.Right(.CallSign, 2) = "/B" Then
                    ElseIf Not .IsMult() Then
                    Else
                        If .IsWorkable() Then
                            normalized = Microsoft.VisualBasic.Left(CType(CallByName(packetspot, MultType, vbGet), String), 4)
                            ' Skips a spot with no square, a square off the map, or a mode that
                            ' does not count for the contest's multiplier rules.
                            If normalized Is Nothing OrElse normalized.Length = 0 OrElse Mults.Keys.Contains(normalized) = False OrElse IsSameContestMode(.Mode) = False Then
                            Else
                                ' Values below 1 include 0, -10 and earlier spot marks, so a later
                                ' spot can replace an earlier one, but a worked square keeps 1.
                                If Mults.Item(normalized)(0) < 1 Then
                                    Mults.Item(normalized)(0) = -1 * .MultCount
                                End If
                            End If
                        End If

                    End If
                End If
            End With
        Next

    End Sub


    ''' <summary>
    ''' Maps each label's Mults value to a back colour: 0 gives the form colour, 1 worked, -1 mult,
    ''' -2 multi-mult, and any other value (including -10) the MyCallSign colour. A tag with no
    ''' Mults entry gets the dupe colour, and the fore colour is then chosen to contrast with the
    ''' back colour.
    ''' </summary>
    Friend Sub SetGridColors()
        ' Count is an Integer used as a Boolean, so any non-zero count of panels runs the loop.
        If Panels.Count Then
            Dim Count As Integer = 0
            For Each gridLabel In Panels(0).Controls
                Count += 1
                ' Every 150 labels control is released once so repainting a large map does not
                ' hold the UI.
                If Count Mod 150 = 0 Then
                    Dim Context = "NotCW"
                    AlleRelCommon.ReleaseControl(Context, False)
                End If
                If Mults.ContainsKey(CType(gridLabel.tag, String)) Then
                    Dim multdata As Object = Mults.Item(gridLabel.tag)(0)

                    If multdata = 0 Then
                        gridLabel.backcolor = BackColor
                    ElseIf multdata = 1 Then
                        gridLabel.backcolor = AlleRelCommon.AppStyles.QBackColor
                    ElseIf multdata = -1 Then
                        gridLabel.backcolor = AlleRelCommon.AppStyles.MultBackColor
                    ElseIf multdata = -2 Then
                        gridLabel.backcolor = AlleRelCommon.AppStyles.MultiMultBackColor
                    Else
                        gridLabel.backcolor = AlleRelCommon.AppStyles.MyCallSignColor
                    End If
                Else
                    gridLabel.backcolor = AlleRelCommon.AppStyles.DupeBackColor
                End If
                gridLabel.forecolor = AlleRelCommon.ForeColorFor(gridLabel.backcolor)
            Next
            ShowCaption()
        End If

    End Sub

    ''' <summary>
    ''' The two trailing digits are read as one number, longitude digit times 10 plus latitude
    ''' digit, so moving west subtracts 10. For example "DM13" gives 13 and then "DM" &amp;
    ''' GridSeperator &amp; "03".
    ''' </summary>
    Friend Function ComputeGridLeft(ByVal GridStr As String) As String

        ' Start at gridstr, and go left (west) one box
        Dim f As String
        Dim nf As Integer
        nf = CType(Val(Microsoft.VisualBasic.Right(GridStr, 2)), Integer)
        ' A longitude digit of 0 borrows from the field: "DM03" gives 3 - 10 < 0, nf becomes 93
        ' and the first letter steps back, giving "CM93".
        If nf - 10 < 0 Then
            nf += 90
            f = Microsoft.VisualBasic.Chr(Microsoft.VisualBasic.Asc(Microsoft.VisualBasic.Left(GridStr, 1)) - 1) _
                 & Microsoft.VisualBasic.Mid(GridStr, 2, 1) & GridSeperator & Format(nf, "00")

        Else
            f = Microsoft.VisualBasic.Left(GridStr, 2) & GridSeperator & Format(nf - 10, "00")
        End If
        Return (f)

    End Function

    '  GridUp          (Go up (north) a row Left Unchanged) (Top Col) (Row 0)
    Friend Function ComputeGridUp(ByVal GridStr As String) As String
        Dim f As String
        Dim s2 As String
        Dim n As Integer
        n = CType(Val(Microsoft.VisualBasic.Right(GridStr, 2)), Integer)

        ' A latitude digit of 9 rolls over into the next field north: "DM19" gives n = 10 and the
        ' second letter steps up, giving "DN10"; otherwise "DM13" becomes "DM14".
        If (n + 1) Mod 10 = 0 Then
            n -= 9
            s2 = Mid(GridStr, 2, 1)
            s2 = Chr(Asc(s2) + 1)

            f = Microsoft.VisualBasic.Left(GridStr, 1) & s2 & GridSeperator & Format(n, "00")
        Else
            f = Microsoft.VisualBasic.Left(GridStr, 2) & GridSeperator & Format(n + 1, "00")
        End If
        Return (f)
    End Function

    '  GridDown        (Go down (south) a row Left Unchanged) (Bottom Col) (Row 8)
    Friend Function ComputeGridDown(ByVal GridStr As String) As String
        Dim f As String
        Dim s2 As String
        Dim n As Integer
        n = CType(Val(Microsoft.VisualBasic.Right(GridStr, 2)), Integer)
        ' A latitude digit of 0 rolls back into the field to the south: "DM10" gives n = 19 and
        ' the second letter steps down, giving "DL19"; otherwise the number drops by one.
        If n Mod 10 = 0 Then
            n += 9
            s2 = Mid(GridStr, 2, 1)
            s2 = Chr(Asc(s2) - 1)
            f = Microsoft.VisualBasic.Left(GridStr, 1) & s2 & GridSeperator & Format(n, "00")
        Else
            f = Microsoft.VisualBasic.Left(GridStr, 2) & GridSeperator & Format(n - 1, "00")
        End If
        Return (f)
    End Function

    ''' <summary>
    ''' Mirrors ComputeGridLeft going east: "DM13" becomes "DM23", and a longitude digit of 9
    ''' carries into the field, so "DM93" becomes "EM03".
    ''' </summary>
    Friend Function ComputeGridRight(ByVal GridStr As String) As String
        Dim f As String
        Dim nf As Integer
        nf = CType(Val(Microsoft.VisualBasic.Right(GridStr, 2)), Integer)
        If nf + 10 >= 100 Then
            nf -= 90
            f = Microsoft.VisualBasic.Chr(Microsoft.VisualBasic.Asc(Microsoft.VisualBasic.Left(GridStr, 1)) + 1) _
                & Microsoft.VisualBasic.Mid(GridStr, 2, 1) & GridSeperator & Format(nf, "00")
        Else
            f = Microsoft.VisualBasic.Left(GridStr, 2) & GridSeperator & Format(nf + 10, "00")
        End If
        Return (f)
    End Function

    ''' <summary>
    ''' Sizes the map to the form, finds its top-left square from GridCenter and rebuilds the panel
    ''' and the Mults keys. Layout and drawing are suspended for the whole rebuild.
    ''' </summary>
    Friend Overrides Sub BuildTLPs()
        ' A minimized form has no usable size, and the row and column counts would come out
        ' meaningless.
        If Me.WindowState = FormWindowState.Minimized Then
            Exit Sub
        End If
        Dim Count As Integer
        Dim StartTime As Integer = TimeGetTime
        Count = 0

        Try
            SharedCode.DoWhileSuspendLayoutAndDrawing(Me, Sub()
                                                              BandsAndModes.Text = ""
                                                              NetTLPRows = -1
                                                              CellBorderSize = 0
                                                              For Each tlp As ExTableLayoutPanel In Panels

                                                                  tlp.Visible = False
                                                              Next

                                                              ' The border is reset to 5 after the panels are
                                                              ' hidden, and each box gets 2*5 pixels around the
                                                              ' measured "MM" text.
                                                              CellBorderSize = 5

                                                              ' With a separator the label text is taller, so
                                                              ' height grows by half; without one the text is
                                                              ' wider, so width grows by half instead.
                                                              Dim GridBoxHeight = TextRenderer.MeasureText("MM", MultFont).Height + 2 * CellBorderSize
                                                              If GridSeperator <> "" Then
                                                                  GridBoxHeight *= 1.5
                                                              End If

                                                              Dim GridBoxWidth = TextRenderer.MeasureText("MM", MultFont).Width + 2 * CellBorderSize
                                                              If GridSeperator = "" Then
                                                                  GridBoxWidth *= 1.5
                                                              End If
                                                              Dim GridStr As String = Microsoft.VisualBasic.Left(GridCenter, 4)
                                                              ' A station saved without a grid square gives the map no centre: no squares,
                                                              ' the warning instead.
                                                              If GridStr.Length < 4 Then
                                                                  MultsWarning.Visible = True
                                                                  Return
                                                              End If

                                                              Dim legendBottom = LegendLayoutPanel.Top + LegendLayoutPanel.Height + 5
                                                              ' Counts are per side of the centre. For example, a
                                                              ' width of 800 and a box width of 40 give (800 - 84)
                                                              ' / 40 = 17.9, which becomes 18 \ 2 = 9 columns on
                                                              ' each side and 19 columns in all. Rows also
                                                              ' subtract the legend's bottom and 60 pixels.
                                                              Dim Columns As Integer = CInt(((Me.Width - 2.1 * GridBoxWidth) / GridBoxWidth) \ 2)
                                                              Dim Rows As Integer = CInt(((Me.Height - legendBottom - 60 - 1.1 * GridBoxHeight) / GridBoxHeight) \ 2)
                                                              GridMapRows = Rows * 2 + 1
                                                              GridMapColumns = Columns * 2 + 1

                                                              ' Walking left by Columns and up by Rows turns the
                                                              ' centre into the top-left square. For example,
                                                              ' "DM13" with two of each gives "CM93" and then
                                                              ' "CM95".
                                                              For Count = 0 To Columns - 1
                                                                  GridStr = ComputeGridLeft(GridStr)
                                                              Next
                                                              For Count = 0 To Rows - 1
                                                                  GridStr = ComputeGridUp(GridStr)
                                                              Next
                                                              BuildGridMapTLP(GridMapRows, GridMapColumns, GridStr, GridBoxHeight, GridBoxWidth)
                                                              ShowMults()

                                                              ' The warning is shown only when the new panel did
                                                              ' not end up visible, such as when the build failed
                                                              ' inside its Catch.
                                                              MultsWarning.Visible = Not Panels(0).Visible

                                                          End Sub)

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try


    End Sub


    ''' <summary>
    ''' Only worked marks (1) go back to 0; spot and expected marks stay until ShowMults rewrites
    ''' them.
    ''' </summary>
    Friend Sub ResetWorkedCellsToUnworked()
        If Not Panels Is Nothing Then
            If Panels.Count Then
                For Each gridLabel In Panels(0).Controls
                    If Mults.ContainsKey(gridLabel.tag) AndAlso Mults.Item(gridLabel.tag)(0) = 1 Then

                        Mults.Item(gridLabel.tag)(0) = 0
                    End If
                Next

            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the panel column by column from the top-left square, going down each column and then
    ''' starting the next column one square east of the previous top.
    ''' </summary>
    Friend Sub BuildGridMapTLP(ByVal rows As Integer, ByVal cols As Integer, ByVal GridStr As String, ByVal GridBoxHeight As Integer, ByVal GridBoxWidth As Integer)
        ' build the TableLayoutPanel for a gridmap display
        Dim sr As Integer
        Dim sc As Integer

        Dim NewGridStr = ""

        ' Panels is cut down to exactly one slot, because the grid map uses only Panels(0).
        If Panels.Count <> 1 Then
            ReDim Preserve Panels(0)
        End If
        ' Mults is emptied so its keys are exactly the squares created below; later lookups treat
        ' any other key as off the map.
        Mults.Clear()
        Try
            ' Old labels are unhooked before disposal so no MouseDown handler from an earlier
            ' build stays attached.
            GridMapLabelsListForCleanup.ForEach(Sub(oldLabel)
                                                    RemoveHandler oldLabel.MouseDown, AddressOf GridCellMouseDown
                                                    oldLabel.Dispose()
                                                End Sub)
            GridMapLabelsListForCleanup.Clear()

            ' The old panel is removed from its parent and disposed before a new one replaces it
            ' in the same slot.
            If Not Panels(0) Is Nothing Then
                Panels(0).Controls.Clear()
                Panels(0).Parent.Controls.Remove(Panels(0))
                Panels(0).Dispose()
                Panels(0) = Nothing
            End If
            Panels(0) = New ExTableLayoutPanel
            ToolTip1.SetToolTip(Panels(0), "Right-Click for options")

            Panels(0).Visible = False
            With Panels(0)
                .Font = MultFont ' This fixes the Arial 8.25 problem
                .AutoSize = False
                .Top = LegendLayoutPanel.Top + LegendLayoutPanel.Height + 5
                .Height = CInt((GridBoxHeight + 1.15) * rows) ' Size of the box
                .Width = CInt((GridBoxWidth + 1.15) * cols)
                .CellBorderStyle = TableLayoutPanelCellBorderStyle.Single
                .Left = 5  ' temporary
                .ContextMenuStrip = MultMenuStrip
                For Each labelz In Panels(0).Controls
                    labelz.font = .Font
                Next

                .ColumnCount = cols ' Next assign cols and rows
                .RowCount = rows

                For sr = 0 To .RowCount - 1
                    .RowStyles.Add(New RowStyle(SizeType.Absolute, GridBoxHeight))
                Next


                For sc = 0 To .ColumnCount - 1
                    ' The next column's top square is computed before the inner loop moves GridStr
                    ' down, because the walk changes GridStr.
                    NewGridStr = ComputeGridRight(GridStr)
                    .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, GridBoxWidth))
                    For sr = 0 To .RowCount - 1

                        Dim gridLabel = New Label

                        With gridLabel
                            ' Every label gets the same name; labels are found through their tags
                            ' and the cleanup list, not by name.
                            .Name = Panels(0).Name & "-Desc" & CStr(0)
                            .Text = GridStr
                            If GridSeperator = "" Then
                                .Tag = GridStr
                            Else
                                ' The tag drops the separator so it matches the keys built from
                                ' log queries and spots, for example "DM13" rather than "DM-13".
                                .Tag = Microsoft.VisualBasic.Left(GridStr, 2) & Microsoft.VisualBasic.Right(GridStr, 2)
                            End If
                            ' Each square gets a one-element array starting at 0, which every
                            ' later pass reads and writes as element 0.
                            Mults.Add(CType(.Tag, String), New Integer(0) {})
                            Mults.Item(CType(.Tag, String))(0) = 0 ' so it can be incremented later...Otherwise exception when trying to sort reduced Mults list.
                            GridStr = ComputeGridDown(GridStr)
                            .Font = MultFont
                            .FlatStyle = FlatStyle.Standard
                            .Dock = DockStyle.Fill
                            .AutoSize = False
                            .Height = GridBoxHeight
                            .Width = GridBoxWidth
                            .TextAlign = ContentAlignment.MiddleCenter
                            .ForeColor = AlleRelCommon.ForeColorFor(Appstyler.QBackColor)
                            .Padding = New Padding(0)
                            .Margin = New Padding(0)
                            .ContextMenuStrip = MultMenuStrip
                            AddHandler .MouseDown, AddressOf GridCellMouseDown
                        End With
                        .Controls.Add(gridLabel, sc, sr)
                        GridMapLabelsListForCleanup.Add(gridLabel)
                        .Visible = True

                    Next

                    ' Moves to the top of the next column to the east.
                    GridStr = NewGridStr

                Next

                .Padding = New Padding(0, 0, 0, 0) ' Again to make sure..
            End With

            Me.Controls.Add(Panels(0))
            Panels(0).Visible = True


        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' For Band and Qso multipliers any spot mode counts. For BandMode and Summit the spot's mode
    ''' family must match the focus radio: CW with CW or CW-R; USB or LSB with USB, LSB, FM or AM;
    ''' RTTY with RTTY or AFSK; PSK with PSK or AFSK. Any other mode or multiplier type returns
    ''' False.
    ''' </summary>
    Friend Function IsSameContestMode(ByVal PsMode As String) As Boolean
        Dim retVal As Boolean = False

        Select Case Station.CurrentContest.IsMultPer(IsMultPerType)
            Case IContest.MultPer.Band
                retVal = True
            Case IContest.MultPer.BandMode, IContest.MultPer.Summit
                Select Case PsMode
                    Case "CW"
                        If Station.FocusRadio.Mode = "CW" OrElse Station.FocusRadio.Mode = "CW-R" Then
                            retVal = True
                        End If
                    Case "USB", "LSB"
                        If Station.FocusRadio.Mode = "USB" OrElse Station.FocusRadio.Mode = "LSB" OrElse Station.FocusRadio.Mode = "FM" OrElse Station.FocusRadio.Mode = "AM" Then
                            retVal = True
                        End If
                    Case Else
                        ' RTTY and PSK are matched as case-insensitive substrings, so mode names
                        ' that contain those words also match.
                        If InStr(PsMode, "RTTY", vbTextCompare) > 0 Then
                            If InStr(Station.FocusRadio.Mode, "RTTY", vbTextCompare) > 0 OrElse InStr(Station.FocusRadio.Mode, "AFSK", vbTextCompare) > 0 Then
                                retVal = True
                            End If
                        End If
                        If InStr(PsMode, "PSK", vbTextCompare) > 0 Then
                            If InStr(Station.FocusRadio.Mode, "PSK", vbTextCompare) > 0 OrElse InStr(Station.FocusRadio.Mode, "AFSK", vbTextCompare) > 0 Then
                                retVal = True
                            End If
                        End If
                End Select
            Case IContest.MultPer.Qso
                retVal = True
        End Select

        Return retVal
    End Function

    ''' <summary>
    ''' Applies the same mode-family rules as IsSameContestMode, but writes MultVal into arr(0) when
    ''' they pass and leaves it unchanged otherwise.
    ''' </summary>
    Public Sub SetMult(arr As Integer(), Contact_Mode As String, MultVal As Integer)
        Select Case Station.CurrentContest.IsMultPer(IsMultPerType)
            Case IContest.MultPer.Band
                arr(0) = MultVal
            Case IContest.MultPer.BandMode, IContest.MultPer.Summit
                Select Case Contact_Mode
                    Case "CW"
                        If Station.FocusRadio.Mode = "CW" OrElse Station.FocusRadio.Mode = "CW-R" Then
                            arr(0) = MultVal
                        End If
                    Case "USB", "LSB"
                        If Station.FocusRadio.Mode = "USB" OrElse Station.FocusRadio.Mode = "LSB" OrElse Station.FocusRadio.Mode = "FM" OrElse Station.FocusRadio.Mode = "AM" Then
                            arr(0) = MultVal
                        End If
                    Case Else

                        If InStr(Contact_Mode, "RTTY", vbTextCompare) > 0 Then
                            'Contact Mode RTTY
                            If InStr(Station.FocusRadio.Mode, "RTTY", vbTextCompare) > 0 OrElse InStr(Station.FocusRadio.Mode, "AFSK", vbTextCompare) > 0 Then
                                arr(0) = MultVal
                            End If
                        End If
                        If InStr(Contact_Mode, "PSK", vbTextCompare) > 0 Then
                            'Contact Mode PSK
                            If InStr(Station.FocusRadio.Mode, "PSK", vbTextCompare) > 0 OrElse InStr(Station.FocusRadio.Mode, "AFSK", vbTextCompare) > 0 Then
                                arr(0) = MultVal
                            End If
                        End If
                End Select
            Case IContest.MultPer.Qso
                arr(0) = MultVal
        End Select
    End Sub

    ''' <summary>
    ''' Compares bands rather than frequencies, so any two frequencies on the same band count as the
    ''' current band.
    ''' </summary>
    Private Function IsCurrentBand(ContactFreq As Double) As Boolean
        Dim isCurrentBandRetVal As Boolean = False
        If BandFor(ContactFreq) = BandFor(Station.FocusRadio.Frequency) Then
            isCurrentBandRetVal = True
        End If
        Return isCurrentBandRetVal
    End Function



    ''' <summary>
    ''' Applies the same skip rules as SetAllTelnetMults to one incoming spot, but repaints the map
    ''' only when the spot actually changed a square.
    ''' </summary>
    Private Sub IngestArraySpot(ps As PacketSpot)

        With ps

            If .IsDupe Then
            ElseIf Microsoft.VisualBasic.Right(.CallSign, 2) = "/B" Then
            ElseIf .IsBustedSpot Then
            ElseIf .IsBusy Then
            ElseIf .IsMyCall Then
            ElseIf Not .IsMult() Then
            Else
                If .IsWorkable Then
                    If BandFor(Station.FocusRadio.Frequency) = BandFor(.Freq) Then
                        Dim normalized As String = Microsoft.VisualBasic.Left(CType(CallByName(ps, MultType, vbGet), String), 4)
                        If normalized Is Nothing OrElse normalized.Length = 0 Then
                        Else
                            Dim setColor As Boolean = False
                            ' A worked square (1) is never replaced by a spot mark, and a spot
                            ' whose mode does not count for the contest leaves the square
                            ' unchanged.
                            If Mults.Keys.Contains(normalized) AndAlso IsSameContestMode(.Mode) AndAlso Mults.Item(normalized)(0) < 1 Then
                                Mults.Item(normalized)(0) = -1 * .MultCount

                                setColor = True

                            End If
                            If setColor Then
                                SetGridColors()
                            End If
                        End If
                    End If

                End If

            End If
        End With
    End Sub

End Class
End Namespace
