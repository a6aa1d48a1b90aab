' Five multiplier windows, each derived from MultsByBand and each a lazily created single instance
' whose shared reference is cleared when the form closes, so the next GetInstance builds a new
' form. Each class sets its window identity and MultType in FormLoad, and lists every possible
' multiplier in ReadLabels: AllMults is an ordered array, and Mults is keyed by multiplier.
' CountLabels sets TotalPossibleMultRows to the size of that list. SetContextMenuVisibility
' enables the context menu items that fit the window. The lists come from fixed zone ranges or
' from AdminDb queries on ctydat, prefixes or the lookup table, chosen by the current contest's
' name.
Imports System.Data.SQLite
Imports System.Text
Imports AlleRel.Net.SharedCode

Namespace AlleRel.Net
Friend Class ZoneMults
    Inherits MultsByBand

    ''' <summary>
    ''' Set by GetInstance and cleared on FormClosing, so a closed form is never handed out again.
    ''' </summary>
    Private Shared _instance As ZoneMults = Nothing

    ''' <summary>
    ''' Returns the existing window, or builds a new one if none exists or the last one was closed.
    ''' </summary>
    Public Shared Function GetInstance() As ZoneMults
        If _instance Is Nothing Then
            _instance = New ZoneMults()
        End If

        Return _instance
    End Function

    ''' <summary>
    ''' Private so that instances come only through GetInstance.
    ''' </summary>
    Private Sub New()
        MultMenuStrip.Renderer = New MyRenderer
    End Sub

    Friend Overrides Sub FormLoad()
        Name = "ZoneMults"
        WindowName = "Zones"
        MultType = "Zn"
    End Sub

    ''' <summary>
    ''' ReDim takes an upper bound, so AllMults(89) holds 90 slots for IARU zones, AllMults(39)
    ''' holds 40, and the SAMOVAR case holds 7. The loop numbers them from 1: for IARU,
    ''' AllMults(0)=1 through AllMults(89)=90. A zone enters Mults only when the show-only-expected
    ''' menu item is unchecked.
    ''' </summary>
    Friend Overrides Sub ReadLabels()
        Mults.Clear()
        If ZoneName = "IARUZone" Then
            ReDim AllMults(89)
        Else
            ReDim AllMults(39)
            If Station.CurrentContest.Name = "SAMOVAR" Then
                ReDim AllMults(6)
            End If
        End If
        For i = 1 To AllMults.Count
            AllMults(i - 1) = i
            If ShowOnlyExpectedMultsToolStripMenuItem.Checked = False Then
                Mults.Add(i, NewArray())
            End If
        Next
    End Sub

    ''' <summary>
    ''' Must give the same sizes as ReadLabels: 90, 40, or 7 for SAMOVAR.
    ''' </summary>
    Friend Overrides Sub CountLabels()
        If ZoneName = "IARUZone" Then
            TotalPossibleMultRows = 90
        Else
            TotalPossibleMultRows = 40
            If Station.CurrentContest.Name = "SAMOVAR" Then
                TotalPossibleMultRows = 7
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lists the master prefixes for the selected zone. It unions distinct rows from prefixes and
    ''' ctydat where the column named by ZoneName equals Val(SelectedMult). Val reads leading
    ''' digits, so "14" gives 14 and non-numeric text gives 0. Errors go to HandleError, and focus
    ''' returns to the main window either way.
    ''' </summary>
    Friend Sub ShowZonesCountriesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowZonesCountriesToolStripMenuItem.Click
        Dim Tempstring As String = ""
        Dim SQLQuery As String

        Try
            SQLQuery = "Select  distinct MasterPrefix from prefixes where " & ZoneName & " = " & Val(SelectedMult)
            SQLQuery = SQLQuery & " Union Select distinct MasterPrefix from ctydat where " & ZoneName & " = " & Val(SelectedMult)
            Using result As SQLiteDataReader = AdminDb.ExecuteQuery(SQLQuery)
                Do While (result.Read())
                    Tempstring = Tempstring & result("MasterPrefix") & vbNewLine
                Loop
            End Using
            aNIMB.Visible = False
            aNIMB.Title.Text = "Countries for Zone " & Val(SelectedMult)
            ' Output is a heading line with the zone column name and number, then one prefix per
            ' line.
            aNIMB.AppendText(ZoneName & " " & Val(SelectedMult) & vbNewLine & Tempstring, ForeColorFor(AppStyles.GridAlternateColor), True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            SetFocusMain(True)
        End Try

    End Sub

    ''' <summary>
    ''' Show-calls-worked needs a selected zone, and rover QTH never applies to zones.
    ''' ShowZonesCountries is left as it is, since this window handles its click.
    ''' </summary>
    Friend Overrides Sub SetContextMenuVisibility()
        ShowCallsWorkedToolStripMenuItem.Enabled = SelectedMult.Length > 0
        SetRoverQTHToolStripMenuItem.Enabled = False
    End Sub

    Private Sub ZoneMults_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        _instance = Nothing
    End Sub
End Class

Friend Class CountryMults
    Inherits MultsByBand

    Private Shared _instance As CountryMults = Nothing

    Public Shared Function GetInstance() As CountryMults
        If _instance Is Nothing Then
            _instance = New CountryMults()
        End If

        Return _instance
    End Function

    Private Sub New()
        MultMenuStrip.Renderer = New MyRenderer
    End Sub

    ''' <summary>
    ''' Only the country window shows the continent filter boxes; it opens with All checked.
    ''' </summary>
    Friend Overrides Sub FormLoad()
        Name = "CountryMults"
        WindowName = "Countries"
        MultType = "CountryPrefix"
        AllCheckbox.Checked = True
        AllCheckbox.Visible = True
        AFCheckbox.Visible = True
        ASCheckBox.Visible = True
        EUCheckBox.Visible = True
        NACheckBox.Visible = True
        OCCheckBox.Visible = True
        SACheckBox.Visible = True
    End Sub

    ''' <summary>
    ''' Builds the ctydat query from the filter boxes, then fills AllMults in MasterPrefix order.
    ''' </summary>
    Friend Overrides Sub ReadLabels()
        ReDim AllMults(0)
        Dim SQLQuery As String
        Dim ContinentString As String = ""
        Try
            Mults.Clear()
            ReDim AllMults(500)
            SQLQuery = "SELECT MasterPrefix from ctydat where "

            ' Each checked continent adds a leading comma, and Mid(...,2) drops the first one.
            ' With EU and NA checked the list is "'EU','NA'".
            Dim sbContinentString As New StringBuilder()
            If AFCheckbox.Checked Then sbContinentString.Append(",'AF'")
            If ASCheckBox.Checked Then sbContinentString.Append(",'AS'")
            If EUCheckBox.Checked Then sbContinentString.Append(",'EU'")
            If NACheckBox.Checked Then sbContinentString.Append(",'NA'")
            If OCCheckBox.Checked Then sbContinentString.Append(",'OC'")
            If SACheckBox.Checked Then sbContinentString.Append(",'SA'")
            If sbContinentString.Length > 0 Then
                ContinentString = Mid(sbContinentString.ToString, 2)
            End If


            ' When All is checked the filter is 1=1, so the continent boxes are ignored.
            If AllCheckbox.Checked = True Then
                SQLQuery = SQLQuery & "1=1 "
            Else
                SQLQuery = SQLQuery & $" Continent in ({ContinentString}) "
            End If

            ' The query text already contains "where", so the first branch is the one taken here.
            ' Starred ctydat rows are dropped unless the contest uses WAE countries.
            If Station.CurrentContest.UsesWAECountries() = False Then
                If SQLQuery.Contains("where") Then
                    SQLQuery = SQLQuery & "and IsStarred = 0 "
                Else
                    SQLQuery = SQLQuery & "where IsStarred = 0 "
                End If
            End If

            SQLQuery = SQLQuery & "Order by MasterPrefix "

            ' Rows fill AllMults(0), AllMults(1) and so on, and TotalPossibleMultRows counts them.
            ' A row past the 501st slot ends the read in the Catch.
            Using result As SQLiteDataReader = AdminDb.ExecuteQuery(SQLQuery)
                TotalPossibleMultRows = 0
                Do While (result.Read())
                    AllMults(TotalPossibleMultRows) = result("MasterPrefix")
                    If IsShowOnlyExpectedMults = False Then
                        Mults.Add(result("MasterPrefix"), NewArray)
                    End If
                    TotalPossibleMultRows += 1
                Loop
            End Using
            ' Trims AllMults to the rows read; with no rows the upper bound -1 leaves it empty.
            ReDim Preserve AllMults(TotalPossibleMultRows - 1)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Counts every ctydat master prefix under the same starred rule but ignores the continent
    ''' boxes, so the total can exceed the rows ReadLabels lists.
    ''' </summary>
    Friend Overrides Sub CountLabels()
        Dim SQLQuery As String
        Try
            SQLQuery = "select Count(masterprefix) as cnt from ctydat "
            If Station.CurrentContest.UsesWAECountries() = False Then
                SQLQuery = SQLQuery & "where IsStarred = 0 "
            End If
            Using result As SQLiteDataReader = AdminDb.ExecuteQuery(SQLQuery)
                If result.Read Then
                    TotalPossibleMultRows = result("Cnt")
                Else
                    Exit Sub
                End If
            End Using
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Treats the label text as a callsign for country lookup. A one-character prefix gets "1"
    ''' appended, so "K" becomes "K1". In an FT prefix a slash becomes "0", so "FT/W" becomes
    ''' "FT0W"; any other slash is removed. The tooltip shows the country description and the
    ''' bearing.
    ''' </summary>
    Friend Overrides Sub SetTooltip(ByRef l As Label)
        Dim C As New CountryClass
        Dim Call1 As String
        Call1 = l.Text
        If Call1.Length < 2 Then Call1 = Call1 & "1"
        If Strings.Left(Call1, 2) = "FT" Then
            Call1 = Replace(Call1, "/", "0")
        End If
        Call1 = Replace(Call1, "/", "")
        C.FindCountry(Call1)
        ToolTip1.SetToolTip(l, C.CountryDescription(False) & vbNewLine & C.BearingDescription("", False))

    End Sub
    ''' <summary>
    ''' Show-calls-worked needs a selection; the zone listing and rover QTH do not apply to
    ''' countries.
    ''' </summary>
    Friend Overrides Sub SetContextMenuVisibility()
        ShowCallsWorkedToolStripMenuItem.Enabled = SelectedMult.Length > 0
        ShowZonesCountriesToolStripMenuItem.Enabled = False
        SetRoverQTHToolStripMenuItem.Enabled = False
    End Sub

    Private Sub CountryMults_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        _instance = Nothing
    End Sub
End Class
Friend Class CountyMults
    Inherits MultsByBand

    Private Shared _instance As CountyMults = Nothing

    Public Shared Function GetInstance() As CountyMults
        If _instance Is Nothing Then
            _instance = New CountyMults()
        End If

        Return _instance
    End Function

    Private Sub New()
        MultMenuStrip.Renderer = New MyRenderer
    End Sub
    ''' <summary>
    ''' For CME, IOTA, EUPSKDX and RDAC this window keys on Sect, and for any other contest on
    ''' Exchange1. A contest with no name also gets Exchange1, which avoids a Select Case on
    ''' Nothing.
    ''' </summary>
    Friend Overrides Sub FormLoad()
        Name = "CountyMults"
        WindowName = "Counties/Other"
        If Station.CurrentContest.Name Is Nothing Then
            MultType = "Exchange1"
        Else
            Select Case Station.CurrentContest.Name
                Case "CME", "IOTA", "EUPSKDX", "RDAC"
                    MultType = "Sect"
                Case Else
                    MultType = "Exchange1"
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reads distinct lookup keys into up to 4001 slots. EARTTY and EAPSK use type EAPROVINC, and
    ''' 9ADX uses type 9ADX. Any other contest uses QSOPARTY with the contest instance's subtype in
    ''' upper case.
    ''' </summary>
    Friend Overrides Sub ReadLabels()
        Mults.Clear()
        ReDim AllMults(4000)
        Dim result As SQLite.SQLiteDataReader = Nothing
        Try
            TotalPossibleMultRows = 0
            Mults.Clear()
            Select Case Station.CurrentContest.Name
                Case "EARTTY", "EAPSK"
                    result = AdminDb.LookupTable.SelectByType("EAPROVINC", "key", "distinct key")
                Case "9ADX"
                    result = AdminDb.LookupTable.SelectByType("9ADX", "key", "distinct key")
                Case Else
                    result = AdminDb.LookupTable.SelectByTypeAndSubType("QSOPARTY", Station.CurrentContestInstance.SubType.ToUpperInvariant, "key", "distinct key")
            End Select
            ' Each key goes into AllMults in reader order, and into Mults only when not limited to
            ' expected multipliers.
            Do While result.Read()
                AllMults(TotalPossibleMultRows) = result("Key")
                If IsShowOnlyExpectedMults = False Then
                    Mults.Add(result("key"), NewArray)
                End If
                TotalPossibleMultRows += 1
            Loop
            ReDim Preserve AllMults(TotalPossibleMultRows - 1)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            ' The reader is not in a Using block, so it is closed here even when the query or the
            ' loop throws.
            CloseSQLiteDataReader(result)
        End Try
    End Sub

    ''' <summary>
    ''' Must mirror the type and subtype choice in ReadLabels so the count matches the listed keys.
    ''' </summary>
    Friend Overrides Sub CountLabels()
        Dim result As SQLiteDataReader = Nothing
        Try
            Select Case (Station.CurrentContest.Name)
                Case "EARTTY", "EAPSK"
                    result = AdminDb.LookupTable.SelectByType("EAPROVINC", "", "Count(Distinct key) as Cnt")
                Case "9ADX"
                    result = AdminDb.LookupTable.SelectByType("9ADX", "", "Count(distinct key) as Cnt")
                Case Else
                    result = AdminDb.LookupTable.SelectByTypeAndSubType("QSOPARTY", Station.CurrentContestInstance.SubType.ToUpperInvariant, "", "Count(Distinct key) as Cnt")
            End Select
            If (result.Read) Then
                TotalPossibleMultRows = result("Cnt")
            Else
                Exit Sub
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            CloseSQLiteDataReader(result)
        End Try
    End Sub

    ''' <summary>
    ''' Rover QTH is offered only when the current contest instance is in rover mode.
    ''' </summary>
    Friend Overrides Sub SetContextMenuVisibility()
        ShowCallsWorkedToolStripMenuItem.Enabled = SelectedMult.Length > 0
        ShowZonesCountriesToolStripMenuItem.Enabled = False
        If Station.CurrentContestInstance.IsRoverMode Then
            SetRoverQTHToolStripMenuItem.Enabled = True
        Else
            SetRoverQTHToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub CountyMults_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        _instance = Nothing
    End Sub

    ''' <summary>
    ''' Takes up to the first 10 characters of the selected multiplier as a grid locator. RoverQTH,
    ''' GridSquare, Latitude and Longitude are all set before ToRow and ReSpotAll run.
    ''' </summary>
    Private Sub SetRoverQTHToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetRoverQTHToolStripMenuItem.Click
        Dim newQTH As String = Strings.Left(SelectedMult, 10)
        Station.RoverQTH = newQTH
        Station.GridSquare = newQTH
        Station.Latitude = LatFromGrid(newQTH)
        Station.Longitude = LongFromGrid(newQTH)
        Station.ToRow()
        PacketManager.ReSpotAll()
    End Sub
End Class

''' <summary>
''' Second county window whose lookup subtype comes from the contest's OtherCountyMultString rather
''' than the instance subtype.
''' </summary>
Friend Class AdditionalCountyMults
    Inherits MultsByBand
    Private Shared _instance As AdditionalCountyMults = Nothing

    Public Shared Function GetInstance() As AdditionalCountyMults
        If _instance Is Nothing Then
            _instance = New AdditionalCountyMults()
        End If

        Return _instance
    End Function
    Private Sub New()
        MultMenuStrip.Renderer = New MyRenderer
    End Sub
    ''' <summary>
    ''' Hides the expected, needed and double-mult labels that the other windows keep.
    ''' </summary>
    Friend Overrides Sub FormLoad()
        Name = "AdditionalCountyMults"
        WindowName = "Additional-Counties"
        MultType = "MiscText"
        ExpectedLabel.Visible = False
        NeededLabel.Visible = False
        DoubleMulLabel.Visible = False
    End Sub

    ''' <summary>
    ''' Like CountyMults.ReadLabels, but always queries QSOPARTY keys under OtherCountyMultString in
    ''' upper case. Rows past the 4001st slot end the read in the Catch.
    ''' </summary>
    Friend Overrides Sub ReadLabels()
        Mults.Clear()
        ReDim AllMults(4000)
        Try
            TotalPossibleMultRows = 0
            Mults.Clear()
            Using result As SQLiteDataReader = AdminDb.LookupTable.SelectByTypeAndSubType("QSOPARTY", Station.CurrentContest.OtherCountyMultString.ToUpperInvariant, "key", "distinct key")
                Do While result.Read()
                    AllMults(TotalPossibleMultRows) = result("Key")
                    If IsShowOnlyExpectedMults = False Then
                        Mults.Add(result("key"), NewArray)
                    End If
                    TotalPossibleMultRows += 1
                Loop
            End Using
            ReDim Preserve AllMults(TotalPossibleMultRows - 1)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Counts distinct keys under the same type and subtype as ReadLabels.
    ''' </summary>
    Friend Overrides Sub CountLabels()
        ' Here we are going to look in lookup file for qsoparty counties
        Try
            Using result = AdminDb.LookupTable.SelectByTypeAndSubType("QSOPARTY", Station.CurrentContest.OtherCountyMultString.ToUpperInvariant, "", "Count(Distinct key) as Cnt")
                If (result.Read) Then
                    TotalPossibleMultRows = result("Cnt")
                Else
                    Exit Sub
                End If
            End Using
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Same menu rules as CountyMults: rover QTH only in rover mode.
    ''' </summary>
    Friend Overrides Sub SetContextMenuVisibility()
        ShowCallsWorkedToolStripMenuItem.Enabled = SelectedMult.Length > 0
        ShowZonesCountriesToolStripMenuItem.Enabled = False
        If Station.CurrentContestInstance.IsRoverMode Then
            SetRoverQTHToolStripMenuItem.Enabled = True
        Else
            SetRoverQTHToolStripMenuItem.Enabled = False
        End If

    End Sub

    Private Sub AdditionalCountyMults_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        _instance = Nothing
    End Sub

    ''' <summary>
    ''' Same grid update as in CountyMults, taken from this window's selection.
    ''' </summary>
    Private Sub SetRoverQTHToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetRoverQTHToolStripMenuItem.Click

        Dim newQTH As String = Strings.Left(SelectedMult, 10)
        Station.RoverQTH = newQTH
        Station.GridSquare = newQTH
        Station.Latitude = LatFromGrid(newQTH)
        Station.Longitude = LongFromGrid(newQTH)
        Station.ToRow()
        PacketManager.ReSpotAll()
    End Sub
End Class
''' <summary>
''' Window for states and sections, keyed on Sect, with keys from the lookup type named by the
''' contest's MultWindowType.
''' </summary>
Friend Class OldSectionMults
    Inherits MultsByBand
    Private Shared _instance As OldSectionMults = Nothing

    Public Shared Function GetInstance() As OldSectionMults
        If _instance Is Nothing Then
            _instance = New OldSectionMults()
        End If

        Return _instance
    End Function

    Private Sub New()
        MultMenuStrip.Renderer = New MyRenderer


    End Sub
    ''' <summary>
    ''' The form Name is "SectionMults", not the class name.
    ''' </summary>
    Friend Overrides Sub FormLoad()
        Name = "SectionMults"
        WindowName = "States/Sections"
        MultType = "Sect"
    End Sub

    ''' <summary>
    ''' For CME, IOTA, EUPSKDX and RDAC it returns early. That leaves Mults empty and AllMults at
    ''' 8001 unset slots, because the county window carries Sect for those contests.
    ''' </summary>
    Friend Overrides Sub ReadLabels()
        Mults.Clear()
        ReDim AllMults(8000)
        Try
            Select Case Station.CurrentContest.Name
                Case "CME", "IOTA", "EUPSKDX", "RDAC"
                    Exit Sub
            End Select
            Mults.Clear()
            ' Lookup type is MultWindowType in upper case, and keys are read in reader order.
            Using result As SQLiteDataReader = AdminDb.LookupTable.SelectByType(Station.CurrentContest.MultWindowType.ToUpperInvariant, "key", "distinct key")
                TotalPossibleMultRows = 0
                Do While (result.Read())
                    AllMults(TotalPossibleMultRows) = result("Key")
                    If IsShowOnlyExpectedMults = False Then
                        Mults.Add(result("key"), NewArray)
                    End If
                    TotalPossibleMultRows += 1
                Loop
            End Using
            ' Trims AllMults to the keys read.
            ReDim Preserve AllMults(TotalPossibleMultRows - 1)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike ReadLabels, this applies no contest exclusion, so the four early-exit contests still
    ''' get a count.
    ''' </summary>
    Friend Overrides Sub CountLabels()
        Try
            Using result As SQLiteDataReader = AdminDb.LookupTable.SelectByType(Station.CurrentContest.MultWindowType.ToUpperInvariant, "", "count(Distinct key) as Cnt")
                If result.Read Then
                    TotalPossibleMultRows = result("Cnt")
                Else
                    Exit Sub
                End If
            End Using
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Friend Overrides Sub SetTooltip(ByRef l As Label)
        ' Shows the section and its bearing rounded to whole degrees. A bearing of 47.6 for "ON"
        ' reads "ON: 48°".
        ToolTip1.SetToolTip(l, l.Text & ": " & Format(BearingToState(l.Text), "0") & "°")
    End Sub
    ''' <summary>
    ''' Show-calls-worked needs a selection; the other two items never apply here.
    ''' </summary>
    Friend Overrides Sub SetContextMenuVisibility()
        ShowCallsWorkedToolStripMenuItem.Enabled = SelectedMult.Length > 0
        ShowZonesCountriesToolStripMenuItem.Enabled = False
        SetRoverQTHToolStripMenuItem.Enabled = False
    End Sub


    Private Sub SectionMults_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        _instance = Nothing
    End Sub

End Class
End Namespace
