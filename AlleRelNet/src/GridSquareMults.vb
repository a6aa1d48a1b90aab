' Shows which grid squares have been worked on each band and mode, or sectors for contests whose
' names start with "HAMSPIR", in one shared window built on MultsByBand. FormLoad picks the window
' title and the MultType name, which is used both as a dxlog column and as a Contact property.
' ShowMults() rebuilds the whole table from the log database and packet spots. Each logged contact
' then updates a single entry through ShowMults(Contact). Closing the form clears the shared
' instance, so the next GetInstance call creates a fresh window.
Imports System.Data.SQLite

Namespace AlleRel.Net
''' <summary>
''' A derived sub-class to display all worked or valid grid squares.
''' </summary>
Friend Class GridSquareMults
    Inherits MultsByBand

    ''' <summary>
    ''' The one and only instance object of our class.
    ''' </summary>
    Dim Shared _instance As GridSquareMults = Nothing

    ''' <summary>
    ''' Method to return the instance of the object.
    ''' Called on entry of our top-level routine, or by any of our methods that
    ''' need access to the user-interface control.
    ''' </summary>
    Public Shared Function GetInstance() As GridSquareMults
        ' Allocate (and initialize) the instance object of this class,
        ' if not already allocated.
        If _instance Is Nothing Then
            _instance = New GridSquareMults()
        End If
        ' Return our newly allocated instance object.
        Return _instance
    End Function

    ''' <summary>
    ''' The constructor is private, so GetInstance is the only way to create the window; it also
    ''' installs the custom menu renderer.
    ''' </summary>
    Private Sub New()
        MultMenuStrip.Renderer = New MyRenderer
    End Sub

    Friend Overrides Sub FormLoad()
        Name = "GridSquareMults"
        ' Contests whose names begin with the seven characters "HAMSPIR" take their multiplier
        ' from MiscText instead of GridSquare.
        If Strings.Left(AlleRelCommon.Station.CurrentContest.Name, 7) = "HAMSPIR" Then
            WindowName = "Sectors"
            MultType = "MiscText"
        Else
            WindowName = "Grid Squares"
            MultType = "GridSquare"
        End If
    End Sub

    Friend Overrides Sub ReadLabels()
        ' Mults is emptied rather than filled with a fixed list, so its keys come only from the
        ' log rows and the contacts that are added later.
        Mults.Clear()
    End Sub

    Friend Overrides Sub SetContextMenuVisibility()
        ' "Show calls worked" needs a selected multiplier, so it stays disabled when SelectedMult
        ' is empty.
        ShowCallsWorkedToolStripMenuItem.Enabled = (SelectedMult.Length > 0)

        If AlleRelCommon.Station.CurrentContestInstance.IsRoverMode Then
            SetRoverQTHToolStripMenuItem.Enabled = True
        Else
            SetRoverQTHToolStripMenuItem.Enabled = False
        End If
        ShowZonesCountriesToolStripMenuItem.Enabled = False
        ShowBeamHeadingToGridMenuItem.Visible = True
        ShowBeamHeadingToGridMenuItem.Enabled = True
    End Sub

    Private Sub GridSquareMults_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Dropping the shared reference makes GetInstance build a new window after this one is
        ' closed, instead of returning the closed form.
        _instance = Nothing
    End Sub

    Private Sub SetRoverQTHToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetRoverQTHToolStripMenuItem.Click
        ' Moves the station to the selected square: it stores the grid, derives latitude and
        ' longitude from it, writes the station with ToRow, and re-spots every packet spot against
        ' the new location.
        AlleRelCommon.Station.RoverQTH = SelectedMult
        AlleRelCommon.Station.GridSquare = SelectedMult
        AlleRelCommon.Station.Latitude = AlleRelCommon.LatFromGrid(SelectedMult)
        AlleRelCommon.Station.Longitude = AlleRelCommon.LongFromGrid(SelectedMult)
        AlleRelCommon.Station.ToRow()
        AlleRelCommon.PacketManager.ReSpotAll()
    End Sub

    Friend Overrides Sub ShowMults()
        Dim BIndex As Integer
        ModeColumns()
        Dim SQL As String
        Dim MIndex As Integer
        Dim Count As Integer = 0
        ' Busy persists between calls. Because DoEvents inside the loop can trigger another
        ' ShowMults, a nested call simply does nothing, and Finally always clears the flag.
        Static Busy As Boolean = False
        If Not Busy Then
            Busy = True
            Try
                AddExpectedMults()
                BandsAndModes.Text = "Bands:" & BandString() & " " & ModeDisplayString()
                Dim PacketMults As List(Of PacketSpot)
                AlleRelCommon.ReleaseControl("NotCW", False)
                Select Case AlleRelCommon.Station.CurrentContest.Name
                    Case "RFCCW", "RFCSSB", "RFCDIGI", "EUAS-CHAMP", "HAMSPIRCW",
                         "HAMSPIRSSB", "HAMSPIRIT"
                        ' These contests use 2-character keys ("FN" from "FN42"), while all others
                        ' use 4 characters ("FN42" from "FN42ab"). A row passes if its MultType
                        ' column is non-empty, but the key is always taken from GridSquare.
                        SQL = String.Format("SELECT distinct {0}, band, mode from dxlog where {1} <> '' and ", "substr(GridSquare,1,2)", MultType)
                    Case Else
                        SQL = String.Format("SELECT distinct {0}, band, mode from dxlog where {1} <> '' and ", "substr(GridSquare,1,4)", MultType)
                End Select
                ' The query text ends in "and ", so the claimed-QSO string must supply the next
                ' condition; band and mode restrictions are appended after it.
                SQL &= AlleRelCommon.Station.CurrentContest.ClaimedQSOSQLWhereString()
                SQL &= BandSQL()
                SQL &= ModeSQL()
                Select Case AlleRelCommon.Station.CurrentContest.Name
                    Case "RFCCW", "RFCSSB", "RFCDIGI", "EUAS-CHAMP", "HAMSPIRCW",
                         "HAMSPIRSSB", "HAMSPIRIT"
                        SQL &= " Order by substr(Gridsquare, 1,2)"
                    Case Else
                        SQL &= " Order by substr(Gridsquare, 1,4)"
                End Select
                Using reader As SQLiteDataReader = AlleRelCommon.DXLogDb.ExecuteQuery(SQL)
                    While reader.Read()
                        BIndex = IndexForBand(CSng(AlleRelCommon.NullsOk(reader("Band"))))
                        MIndex = IndexforMode(AlleRelCommon.NullsOk(reader("Mode")))
                        ' Rows with an empty key, or with a band or mode that has no display
                        ' column (index -1), are skipped.
                        If Trim(AlleRelCommon.NullsOk(reader(0))).Length <> 0 AndAlso Not (BIndex = -1 Or MIndex = -1) Then
                            If Not Mults.Keys.Contains(CStr(reader(0))) Then
                                Mults.Add(CStr(reader(0)), NewArray())
                            End If
                            TimerOn(False)
                            ' Each multiplier's cells form one flat array with one column per band
                            ' for each mode. For example, BIndex 2 and MIndex 1 with 6 band
                            ' columns give cell 8.
                            Mults(CStr(reader(0)))(BIndex + BandColumns() * MIndex) = 1
                            Count += 1
                            If Count Mod 100 = 0 Then
                                Application.DoEvents()
                            End If
                        End If
                    End While
                End Using
                ' Packet spots are merged only after the log rows have been marked.
                PacketMults = AlleRelCommon.PacketManager.AllMults()
                If PacketMults.Count > 0 Then
                    stn_StationSpotted(PacketMults)
                End If
                ' AllMults is rebuilt from the keys; if Mults is empty, ReDim(-1) produces an
                ' empty array.
                ReDim AllMults(Mults.Keys.Count - 1)
                For Count = 0 To Mults.Keys.Count - 1
                    AllMults(Count) = Mults.Keys.ElementAtOrDefault(Count)
                Next
                SortMultList()
                ShowCaption()
            Catch ex As Exception
                SharedCode.HandleError(ex, "", "", "")
            Finally
                Busy = False
            End Try
        End If
    End Sub

    Friend Overrides Sub stn_ContactLogged(ByVal c As Contact) Handles stn.ContactLogged
        ShowMults(c)
    End Sub

    Friend Overrides Sub ShowMults(ByRef c As Contact)
        ' Reads the Contact property named by MultType through late binding.
        Dim Mult As String = CallByName(c, MultType, CallType.Get)
        Dim BIndex, MIndex As Integer
        Select Case AlleRelCommon.Station.CurrentContest.Name
            Case "RFCCW", "RFCSSB", "RFCDIGI", "EUAS-CHAMP", "HAMSPIRCW",
                 "HAMSPIRSSB", "HAMSPIRIT"
                ' Truncates the value the same way the SQL query does, so these keys match those
                ' built from the log.
                Mult = Strings.Left(Mult, 2)
            Case Else
                Mult = Strings.Left(Mult, 4)
        End Select

        If Mult.Length = 0 Then Return
        With c
            BIndex = IndexForBand(.Band)
            MIndex = IndexforMode(.Mode)
        End With

        If BIndex = -1 Or MIndex = -1 Then Return

        ' With either MultType value set in FormLoad, any key not yet present is added.
        If Not Mults.ContainsKey(Mult) And
            (AllMults.Contains(Mult) Or
             MultType = "GridSquare" Or
             MultType = "MiscText") Then
            Mults.Add(Mult, NewArray())
            SetMultValues(Mults(Mult), BIndex, MIndex)
            TimerOn(False)
        End If

        ' SetMultValues's result decides whether the timer is restarted.
        If SetMultValues(Mults(Mult), BIndex, MIndex) Then TimerOn(False)
        SortMultList()
        If "Zn" = MultType And Mult.Length = 1 Then
            Mult = " " + Mult
        End If
        ShowAMultFromPanel(Mult, c.Band, c.Mode)
    End Sub
End Class
End Namespace
