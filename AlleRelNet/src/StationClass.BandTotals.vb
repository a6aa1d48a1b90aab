Imports System.Data.SQLite

Namespace AlleRel.Net
Partial Friend Class StationClass

    ''' <summary>The heading the antenna was last turned to.</summary>
    Public Property Beam As Integer

    ''' <summary>Tells the windows that a spot was removed (SpotDeleted).</summary>
    Public Sub RemoveSpot(ByVal ps As PacketSpot)
        If ps IsNot Nothing Then RaiseSpotDeleted({ps})
    End Sub

    Public Sub RemoveSpots(ByVal spots As IEnumerable(Of PacketSpot))
        If spots IsNot Nothing Then RaiseSpotDeleted(spots)
    End Sub

    ''' <summary>The call typed in the entry window of a radio (the focused one when 0).</summary>
    Public Function Inputs(Optional ByVal radioNr As Integer = 0) As CallInput
        Return New CallInput(If(radioNr = 0, FocusWindowNr, radioNr))
    End Function

    Friend Class CallInput
        Private ReadOnly radioNr As Integer

        Public Sub New(ByVal aRadioNr As Integer)
            radioNr = aRadioNr
        End Sub

        Private Function CallBox() As Windows.Forms.Control
            Dim window As EntryWindow = Station.EntryWindowFor(radioNr)
            If window Is Nothing Then Return Nothing
            Return window.Controls.Find("CallSign", True).FirstOrDefault()
        End Function

        Public Property CurrentCallLetters As String
            Get
                Dim box As Windows.Forms.Control = CallBox()
                Return If(box Is Nothing, "", box.Text)
            End Get
            Set(ByVal value As String)
                Dim box As Windows.Forms.Control = CallBox()
                If box IsNot Nothing Then box.Text = value
            End Set
        End Property
    End Class

#Region "Band totals of the current contest (REG1TEST export)"
    Private Function BandScalar(ByVal sql As String, ByVal band As Single) As Integer
        Dim p As New List(Of SQLiteParameter) From {
            New SQLiteParameter("@ContestNR", CurrentContestInstance.ContestNR), New SQLiteParameter("@Band", band)}
        Dim v As Object = DXLogDb.ExecuteScalar(sql, p)
        Return If(v Is Nothing OrElse IsDBNull(v), 0, CInt(v))
    End Function

    Public Function NumberOfContactsForBand(ByVal band As Single) As Integer
        Return BandScalar("Select count(*) from DXLog where ContestNR = @ContestNR and Band = @Band and ifnull(ContactType, '') <> 'D'", band)
    End Function

    Public Function NumberOfContactsForBandIncDupes(ByVal band As Single) As Integer
        Return BandScalar("Select count(*) from DXLog where ContestNR = @ContestNR and Band = @Band", band)
    End Function

    Public Function NumberOfPointsForBand(ByVal band As Single) As Integer
        Return BandScalar("Select sum(Points) from DXLog where ContestNR = @ContestNR and Band = @Band and ifnull(ContactType, '') <> 'D'", band)
    End Function

    ''' <summary>Different grid squares (four characters) worked on the band.</summary>
    Public Function NumberOfGridsForBand(ByVal band As Single) As Integer
        Return BandScalar("Select count(distinct upper(substr(GridSquare, 1, 4))) from DXLog where ContestNR = @ContestNR and Band = @Band and length(GridSquare) >= 4", band)
    End Function

    Public Function NumberOfDXCCForBand(ByVal band As Single) As Integer
        Return BandScalar("Select count(distinct CountryPrefix) from DXLog where ContestNR = @ContestNR and Band = @Band and ifnull(CountryPrefix, '') <> ''", band)
    End Function

    ''' <summary>The band's QSO of most points (the longest distance), read to its row; Nothing when the band has none.</summary>
    Public Function BestDXForBand(ByVal band As Single) As SQLiteDataReader
        Dim rdr As SQLiteDataReader = DXLogDb.ExecuteQuery("Select Call, GridSquare, Points from DXLog where ContestNR = @ContestNR and Band = @Band order by Points desc limit 1",
                                                           New List(Of SQLiteParameter) From {
                                                               New SQLiteParameter("@ContestNR", CurrentContestInstance.ContestNR), New SQLiteParameter("@Band", band)})
        If rdr Is Nothing Then Return Nothing
        If rdr.Read() Then Return rdr
        rdr.Close()
        Return Nothing
    End Function
#End Region

#Region "The operator at the keyboard"
    Private _currentOp As OperatorPreferences

    ''' <summary>The preferences of the operator logged in (CurrentOperator), read again when the operator changes.</summary>
    Public ReadOnly Property CurrentOp As OperatorPreferences
        Get
            If _currentOp Is Nothing OrElse _currentOp.Name <> (CurrentOperator & "") Then _currentOp = New OperatorPreferences(CurrentOperator & "")
            Return _currentOp
        End Get
    End Property

    Friend Class OperatorPreferences
        Public ReadOnly Name As String
        ''' <summary>
        ''' The operator types the exchange after the call in the call box ("W1AW 59 05"); key
        ''' "Log Exchange In CallSign" of the operator's settings file (SaveOperatorSettings).
        ''' </summary>
        Public ReadOnly LogExchangeInCallSign As Boolean

        Public Sub New(ByVal aName As String)
            Name = aName
            If aName.Length = 0 OrElse Not aName.All(Function(ch As Char) Char.IsLetterOrDigit(ch)) Then Return
            Dim settingsFile As String = FilePathMgr.FolderPathUserSkinsAndLayouts & "\" & aName & ".settings"
            If IO.File.Exists(settingsFile) Then
                LogExchangeInCallSign = UCase(Trim(GetPrivateProfileString("Settings", "Log Exchange In CallSign", "False", settingsFile))) = "TRUE"
            End If
        End Sub
    End Class
#End Region

End Class
End Namespace
