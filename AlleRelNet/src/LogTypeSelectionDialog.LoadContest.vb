' Prepares the contest-selection form in one of two modes. LoadNewContest lists the contests that
' may be started, skipping names IsObsoleteContest rejects, and fills the file-name boxes from the
' station's current contest. It then counts logged QSOs whose contest number has no contest
' instance. LoadExistingContest binds earlier contest instances to a grid and puts the cursor on
' the row of the current instance. SetCabrilloVersionValues refills the category lists for
' Cabrillo 2.0 or 3.0 and, for a new contest, fills in defaults.
Imports System.Text
Imports AlleRel.Net
Imports System.Data.SQLite

Namespace AlleRel.Net
Partial Friend Class LogTypeSelectionDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds the two columns to dtContests outside the Try, so it expects that table to have no
    ''' columns yet; adding a column name that already exists throws.
    ''' </summary>
    Private Sub LoadNewContest()
        Dim i As Integer
        Dim j As Integer = 0
        Dim new_contest_rows As DataRow()

        dtContests.Columns.Add("Contest", GetType(String))
        dtContests.Columns.Add("Description", GetType(String))
        ' The combo shows the internal contest name, while SelectedValue returns the row's display
        ' name from the Description column.
        Me.LogTypeCombo.DataSource = dtContests
        Me.LogTypeCombo.DisplayMember = "Contest"
        Me.LogTypeCombo.ValueMember = "Description"
        Try
            ci = New ContestInstance
            Text = DBSupport.strLogDBName
            new_contest_dt = GetNewContestDataTable()
            ' Select() with no filter returns every row, so new_contest_rows(i) lines up with the
            ' Rows.Count loop bound below.
            new_contest_rows = new_contest_dt.Select()
            formload = True
            LogTypeCombo.Font = AppStyles.SmallFont
            StartDateText.Font = AppStyles.SmallFont

            ' i walks all source rows, but j counts only the rows kept, so j is the combo index.
            ' For example, with rows NAQSOSSB then CQWWCW, NAQSOSSB is skipped and CQWWCW becomes
            ' item 0. If LogType is CQWWCW, SelectedIndex becomes 0.
            For i = 0 To new_contest_dt.Rows.Count - 1

                If Not IsObsoleteContest(CStr(new_contest_rows(i).Item("Name"))) Then
                    dtContests.Rows.Add(new_contest_rows(i).Item("Name"), new_contest_rows(i).Item("DisplayName"))
                    ' DispName is filled in step with the combo items, so it must hold at least as
                    ' many entries as there are kept contests.
                    DispName(j) = CStr(new_contest_rows(i).Item("DisplayName"))
                    ' The preselection matches on the internal Name, not on the display name.
                    If new_contest_rows(i).Item("Name").ToString = LogType Then
                        LogTypeCombo.SelectedIndex = j
                    End If
                    j = j + 1
                End If
            Next
            ' The file boxes follow the station's current contest and instance subtype, not the
            ' combo selection made above.
            With Station.CurrentContest

                MasterFileName.Text = DBSupport.MasterDTAFor(.Name, Station.CurrentContestInstance.SubType)

                SSBFile.Text = DBSupport.FunctionKeyFileFor(.Name, FunctionKeyMode.Ssb, Station.CurrentContestInstance.SubType)

                CWFile.Text = DBSupport.FunctionKeyFileFor(.Name, FunctionKeyMode.Cw, Station.CurrentContestInstance.SubType)

                DigiFile.Text = DBSupport.FunctionKeyFileFor(.Name, FunctionKeyMode.Digi, Station.CurrentContestInstance.SubType)

                CallHistFile.Text = DBSupport.CallHistFor(.Name, Station.CurrentContestInstance.SubType)
                GoalFile.Text = DBSupport.GoalsFor(.Name, Station.CurrentContestInstance.SubType)
            End With
            NewContestFlagChanged(NewContestFlag)
            ' The result of OnlyOneLostContest is discarded here, so for now the call only runs
            ' the query.
            CheckForLostQSOs()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub
    Private Sub CheckForLostQSOs()
        OnlyOneLostContest()
    End Sub

    ''' <summary>
    ''' Counts the distinct ContestNr values in DXLog that have no matching ContestInstance row. It
    ''' returns True only when that count is exactly 1; zero, two or more, or a query error give
    ''' False.
    ''' </summary>
    Private Function OnlyOneLostContest() As Boolean
        Dim SQL As New StringBuilder
        Dim Reader As SQLiteDataReader = Nothing

        Try
            SQL.Append("Select count (distinct ContestNr) as Cnt " & _
                       "from DXLog " & " where ContestNr not   " & _
                       "in (Select distinct ContestNr from ContestInstance)")
            Reader = DXLogDb.ExecuteQuery(SQL.ToString)

            Reader.Read()
            ' A count query yields one row even when nothing matches. For example, orphan numbers
            ' 7 and 9 give Cnt = 2, so the result is False.
            OnlyOneLostContest = (Reader.Item("Cnt") = 1)
        Catch ex As Exception
            HandleError(ex, "", "", "")
            OnlyOneLostContest = False
        Finally
            CloseSQLiteDataReader(Reader)
        End Try
    End Function
    ''' <summary>
    ''' Returns the first orphan ContestNr the reader yields. Because there is no ORDER BY, the
    ''' number is only well defined when OnlyOneLostContest is True. With no orphan rows, reading
    ''' the item with no current row throws, and the Catch turns that into -1.
    ''' </summary>
    Private Function LostContestNr() As Integer
        Dim SQL As New StringBuilder
        Dim Reader As SQLiteDataReader = Nothing

        Try
            SQL.Append("Select distinct ContestNr " & _
                       "from DXLog " & " where ContestNr not   " & _
                       "in (Select distinct ContestNr from ContestInstance)")
            Reader = DXLogDb.ExecuteQuery(SQL.ToString)

            Reader.Read()
            LostContestNr = CInt(Reader.Item("ContestNr"))
        Catch ex As Exception
            HandleError(ex, "", "", "")
            LostContestNr = -1
        Finally
            CloseSQLiteDataReader(Reader)
        End Try
    End Function

    Private Sub LoadExistingContest()
        Dim i As Short
        Dim j As Short
        Dim found As Boolean = False

        Try
            ci = New ContestInstance
            Text = DBSupport.strLogDBName
            previous_contest_dt = GetPreviousContestDataTable()
            ' This copy is sorted by StartDate descending and is used only for the search below.
            ' The grid itself is bound to previous_contest_dt.
            previous_contest_rows = previous_contest_dt.Select("", "StartDate DESC")

            With ContestGrid
                .AllowUserToOrderColumns = False
                .AllowUserToResizeRows = False
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .RowHeadersVisible = False
                .RowsDefaultCellStyle.BackColor = AppStyles.GridMainColor
                .AlternatingRowsDefaultCellStyle.BackColor = AppStyles.GridAlternateColor
                .ForeColor = AppStyles.GridForeColor()
                .BackgroundColor = AppStyles.GridMainColor
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
                .Font = AppStyles.SmallFont
                .GridColor = AppStyles.GridMainColor
                .BorderStyle = BorderStyle.Fixed3D
                .DataSource = previous_contest_dt

                ' Every column is hidden first, so only the three columns unhidden below appear,
                ' even if the query adds more columns.
                For i = 0 To CShort(previous_contest_dt.Columns.Count - 1)
                    .Columns(i).Visible = False
                Next

                ' Gives equal margins on both sides. For example, a form Width of 600 with Left at
                ' 10 gives a width of 580.
                PreviousContest.Width = Width - 2 * PreviousContest.Left
                .Columns("ContestName").Visible = True
                .Columns("ContestName").HeaderText = "Contest"
                .Columns("ContestName").SortMode = DataGridViewColumnSortMode.NotSortable

                .Columns("StartDate").DefaultCellStyle.Format = "yyyy-MM-dd HH:mm:ss"
                .Columns("StartDate").Visible = True
                .Columns("StartDate").HeaderText = "Start Date"
                .Columns("StartDate").SortMode = DataGridViewColumnSortMode.NotSortable

                .Columns("DisplayName").Visible = True
                .Columns("DisplayName").HeaderText = "Contest Description"
                .Columns("DisplayName").SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns("DisplayName").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            End With

            ' CShort throws OverflowException for contest numbers above 32767, which the Catch
            ' reports through HandleError.
            j = CShort(Station.CurrentContestInstance.ContestNR)

            For i = 0 To CShort(previous_contest_rows.Count - 1)
                ' Val converts the cell to a number, so a ContestNR stored as text still compares
                ' equal to j.
                If Val(previous_contest_rows(i).Item("ContestNR")) = j Then
                    ' Column 1 must be visible here, since a hidden cell cannot become the current
                    ' cell.
                    ContestGrid.CurrentCell = ContestGrid.Item(1, i)
                    found = True
                    Exit For
                End If
            Next
            ' When the loop ends without a match, i has run one past the last index. For example,
            ' with 5 rows i ends at 5, so it is reset to the first row before UpdateContestGrid.
            If Not found Then
                i = 0
            End If

            UpdateContestGrid(i)
            ContestGrid.AutoResizeRows()
            ContestGrid.AutoResizeColumns()
            ContestGrid.AutoResizeColumnHeadersHeight()

            ' formload is set only after the grid and its selection are in place.
            formload = True
            ContestGrid.BringToFront()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Uses an exact, case-sensitive match on the internal contest name. Only LoadNewContest uses
    ''' it, so existing logs of these contests still load.
    ''' </summary>
    Private Function IsObsoleteContest(name As String) As Boolean
        Select Case name
            Case "NAQSOSSB", "NAQSOCW", "DELETEDQS"
                Return True
            Case "9ACW"
                Return True
            Case "RSGBJubile", "ARRL160M", "RSGBCMWLTH", "ANARTSRTTY"
                Return True
            Case "CWJFMM", "DLDCRTTY"
                Return True
            Case "UKDXCW", "UKDXSSB", "UKDXRTTY"
                Return True
            Case "RSGB160CW", "10MRTTY", "HAMSPIRCW", "HAMSPIRSSB", "FTROUNDUP"
                Return True
            Case "ANATOLRTTY", "CISDXCW", "CISDXQPSK", "CISDXRTTY"
                Return True
            Case "CISDXSSB", "CQSASSB", "DARC10MDIG", "EPCPSK63QP"
                Return True
            Case "EPCRUDX", "EPCWWDX", "EQSO", "EUSCW"
                Return True
            Case "EUSSSB", "HBC", "JTD", "JTDXRTTY"
                Return True
            Case "LOTWCW", "LOTWRTTY", "LOTWSSB", "LZFIELD60"
                Return True
            Case "NAURYZDX", "NRAUVHF", "QCWAQSO", "RSGB2128"
                Return True
            Case "RUSDXPSK", "SCCRTTY", "SYLRA", "TARAGRID"
                Return True
            Case "TARAPSK", "TARARTTY", "UBAWINTER", "UKRCUPLP"
                Return True
            Case "VHFHGOB", "WWIH"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' A version other than "2.0" or "3.0" leaves the lists and visibility as they were, but the
    ''' new-contest defaults below still apply.
    ''' </summary>
    Private Sub SetCabrilloVersionValues(ByRef CabrilloVersion As String)
        Select Case CabrilloVersion
            Case "2.0"
                OperatorCategory.Items.Clear()
                OperatorCategory.Items.Add("SINGLE-OP")
                OperatorCategory.Items.Add("SINGLE-OP-ASSISTED")
                OperatorCategory.Items.Add("MULTI-ONE")
                OperatorCategory.Items.Add("MULTI-TWO")
                OperatorCategory.Items.Add("MULTI-MULTI")
                OperatorCategory.Items.Add("SCHOOL-CLUB")
                OperatorCategory.Items.Add("CHECKLOG")
                OperatorCategory.Items.Add("SINGLE-OP-PORTABLE")
                OperatorCategory.Items.Add("ROVER")
                OperatorCategory.Items.Add("MULTI-UNLIMITED")
                OperatorCategory.Items.Add("MULTI-LIMITED")

                BandCategory.Items.Clear()
                BandCategory.Items.Add("ALL")
                BandCategory.Items.Add("160M")
                BandCategory.Items.Add("80M")
                BandCategory.Items.Add("40M")
                BandCategory.Items.Add("20M")
                BandCategory.Items.Add("15M")
                BandCategory.Items.Add("10M")
                BandCategory.Items.Add("LIMITED")
                BandCategory.Items.Add("CHECKLOG")

                OverlayCategory.Items.Clear()
                OverlayCategory.Items.Add("N/A")
                OverlayCategory.Items.Add("ROOKIE")
                OverlayCategory.Items.Add("BAND-LIMITED")
                OverlayCategory.Items.Add("TB-WIRES")
                OverlayCategory.Items.Add("OVER-50")
                OverlayCategory.Items.Add("HQ")
                OverlayCategory.Items.Add("NOVICE-TECH")
                OverlayCategory.Items.Add("EXPERT")

                ' The 2.0 layout hides the station, assisted, transmitter and time controls,
                ' because that version's categories are carried by the longer operator list
                ' instead.
                SetVisibility(False)
            Case "3.0"
                OperatorCategory.Items.Clear()
                OperatorCategory.Items.Add("SINGLE-OP")
                OperatorCategory.Items.Add("MULTI-OP")
                OperatorCategory.Items.Add("CHECKLOG")

                BandCategory.Items.Clear()
                BandCategory.Items.Add("ALL")
                BandCategory.Items.Add("160M")
                BandCategory.Items.Add("80M")
                BandCategory.Items.Add("40M")
                BandCategory.Items.Add("20M")
                BandCategory.Items.Add("15M")
                BandCategory.Items.Add("10M")
                BandCategory.Items.Add("6M")
                BandCategory.Items.Add("4M")
                BandCategory.Items.Add("2M")
                BandCategory.Items.Add("222")
                BandCategory.Items.Add("432")
                BandCategory.Items.Add("902")
                BandCategory.Items.Add("1.2G")
                BandCategory.Items.Add("2.3G")
                BandCategory.Items.Add("3.4G")
                BandCategory.Items.Add("5.7G")
                BandCategory.Items.Add("10G")
                BandCategory.Items.Add("24G")
                BandCategory.Items.Add("47G")
                BandCategory.Items.Add("75G")
                BandCategory.Items.Add("119G")
                BandCategory.Items.Add("142G")
                BandCategory.Items.Add("241G")
                BandCategory.Items.Add("LIGHT")
                BandCategory.Items.Add("VHF-3-BAND")
                BandCategory.Items.Add("VHF-FM-ONLY")

                OverlayCategory.Items.Clear()
                OverlayCategory.Items.Add("N/A")
                OverlayCategory.Items.Add("CLASSIC")
                OverlayCategory.Items.Add("TB-WIRES")
                OverlayCategory.Items.Add("NOVICE-TECH")
                OverlayCategory.Items.Add("OVER-50")
                OverlayCategory.Items.Add("ROOKIE")
                OverlayCategory.Items.Add("YL")
                OverlayCategory.Items.Add("YOUTH")
                ' A user-defined overlay is appended only for 3.0, and only when it is not empty.
                If UserDefContest.COverlayCategory <> "" Then
                    OverlayCategory.Items.Add(UserDefContest.COverlayCategory)
                End If
                SetVisibility(True)
        End Select

        ' Defaults are written only for a new contest, so an existing contest keeps the values
        ' already loaded.
        If NewContestFlag Then
            ' 2.0 defaults to SINGLE-OP-ASSISTED because its operator list folds assistance into
            ' the category. 3.0 keeps SINGLE-OP and sets AssistedCategory separately.
            If CabrilloVersion = "2.0" Then
                OperatorCategory.Text = "SINGLE-OP-ASSISTED"
            Else
                OperatorCategory.Text = "SINGLE-OP"
            End If

            BandCategory.Text = "ALL"
            PowerCategory.Text = "HIGH"
            OverlayCategory.Text = "N/A"
            StationCategory.Text = "FIXED"
            AssistedCategory.Text = "ASSISTED"
            TransmitterCategory.Text = "ONE"
            TimeCategory.Text = "N/A"

            ' These overrides come after the generic defaults, so FDGOTA ends with LOW power and
            ' all modes whatever ran before.
            If WorkingContestName() = "FDGOTA" Then
                ModeCategory.Text = "SSB+CW+DIGITAL"
                PowerCategory.Text = "LOW"
                OperatorCategory.Text = "SINGLE-OP"
                TransmitterCategory.Text = "ONE"
            End If

        End If
    End Sub
    ''' <summary>
    ''' EditOffTimesButton is hidden for either argument value.
    ''' </summary>
    Private Sub SetVisibility(ByRef aBoolean As Boolean)
        StationCategory.Visible = aBoolean
        AssistedCategory.Visible = aBoolean
        TransmitterCategory.Visible = aBoolean
        TimeCategory.Visible = aBoolean
        StationLabel.Visible = aBoolean
        AssistedLabel.Visible = aBoolean
        TransmitterLabel.Visible = aBoolean
        TimeLabel.Visible = aBoolean
        EditOffTimesButton.Visible = False
    End Sub

    ''' <summary>
    ''' Window state and position are saved on every close. When Cancel is disabled, closing the
    ''' form runs the OK handler, so a close still goes through the OK path.
    ''' </summary>
    Private Sub LogTypeSelectionDialog_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        SaveFormWindowState(Me, "", "")
        SaveFormPosition(Me, "", "")
        If CanceledButton.Enabled = False Then
            OKButton_Click(OKButton, New EventArgs)
        End If
    End Sub

    Private Sub HelpBtn_Click(eventSender As Object, eventArgs As EventArgs) Handles HelpBtn.Click
        ShowHelp(11)
    End Sub
End Class
End Namespace
