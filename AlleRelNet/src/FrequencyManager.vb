' Keeps one radio's per-band, per-mode frequencies in an in-memory Collection and keeps it in step
' with the BandModeFrequency table. Initialize sets the radio number and then calls Refresh.
' Refresh empties the collection and reloads the radio's rows through AddReplace. AddReplace
' normalises the mode and uses BandModeFrequencyFor to either update the matching band/mode entry
' or add a new one. SaveBMFs writes the collection back by deleting the radio's rows and inserting
' entries between BeginTransaction and CommitTransaction.
Imports System.Data.SQLite

Namespace AlleRel.Net
Friend Class FrequencyManager
    Implements System.Collections.IEnumerable
    Private mCol As Collection
    Private mvarRadioNr As Short
    ''' <summary>
    ''' Counts consecutive BandModeFrequencyFor calls with the same band and translated mode;
    ''' oldband and oldmode hold the previous call's values, and a change in either restarts the
    ''' count.
    ''' </summary>
    Private BandModeCount As Integer = 0
    Private oldband As Single = 0.0F
    Private oldmode As String = ""

    Public Property RadioNr() As Short
        Get

            RadioNr = mvarRadioNr

        End Get
        Set(ByVal Value As Short)

            mvarRadioNr = Value

        End Set
    End Property

    Default Public ReadOnly Property item(ByVal vntIndexKey As Object) As BandModeFrequency
        Get

            item = mCol.item(vntIndexKey)

        End Get
    End Property
    Public ReadOnly Property count() As Integer
        Get

            count = mCol.count

        End Get
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

        GetEnumerator = mCol.GetEnumerator

    End Function

    ''' <summary>
    ''' Maps radio mode aliases onto the mode names stored here: Nothing becomes "CW", input is
    ''' trimmed, and unmapped values pass through unchanged.
    ''' </summary>
    Private Function TranslateRadioModeToFreqMgrMode(ByVal RadioMode As String) As String

        If RadioMode Is Nothing Then

            TranslateRadioModeToFreqMgrMode = "CW"
            Exit Function

        End If

        RadioMode = RadioMode.Trim

        Select Case RadioMode

            Case "CW-R"
                TranslateRadioModeToFreqMgrMode = "CW"

            Case "PSK"
                TranslateRadioModeToFreqMgrMode = "PSK31"

            Case "CW/DIG"
                TranslateRadioModeToFreqMgrMode = "CW"

            Case "DIG"
                TranslateRadioModeToFreqMgrMode = "RTTY" 'This must be changed for new phone models...:(

            Case Else
                TranslateRadioModeToFreqMgrMode = RadioMode
        End Select

    End Function

    Public Function BandModeFrequencyFor(ByRef aFreq As Double, ByRef amode As String) As BandModeFrequency

        Dim fband As Single = BandFor(aFreq)
        Dim bmf As BandModeFrequency
        BandModeFrequencyFor = Nothing
        Dim TranslatedMode As String
        TranslatedMode = TranslateRadioModeToFreqMgrMode(amode)
        ' Any mode ending in "SB" is chosen by frequency, so "USB" at 3750 becomes "LSB" and "LSB"
        ' at 14200 becomes "USB".
        If Right(TranslatedMode, 2) = "SB" Then
            If aFreq < 8000 Then
                TranslatedMode = "LSB"
            Else
                TranslatedMode = "USB"
            End If
        End If

        If fband <> oldband Then BandModeCount = 0
        If TranslatedMode <> oldmode Then BandModeCount = 0
        oldband = fband
        oldmode = TranslatedMode
        BandModeCount += 1

        For Each bmf In Me
            If fband = bmf.Band Then
                ' And binds tighter than Or, so each line is one mode pair; only the five listed
                ' modes can match, and the first entry in the same band wins.
                If TranslatedMode = "CW" And bmf.Mode = "CW" Or
                        TranslatedMode = "LSB" And bmf.Mode = "LSB" Or
                        TranslatedMode = "USB" And bmf.Mode = "USB" Or
                        TranslatedMode = "RTTY" And bmf.Mode = "RTTY" Or
                        TranslatedMode = "PSK31" And bmf.Mode = "PSK31" Then
                    BandModeFrequencyFor = bmf
                    Exit For
                End If
            End If

        Next bmf

    End Function
    Public Function AddReplace(ByRef Mode As String, ByRef Frequency As Double, Optional ByRef sKey As String = "") As BandModeFrequency

        Dim bmf As BandModeFrequency
        Dim newbmf As BandModeFrequency = Nothing
        Dim tmode As String

        tmode = Mode
        ' Radio mode aliases are translated here, before the mode filter below.
        tmode = TranslateRadioModeToFreqMgrMode(Mode)

        If Right(Mode, 2) = "SB" Then
            If Frequency < 8000 Then
                tmode = "LSB"
            Else
                tmode = "USB"
            End If
        End If

        ' Modes outside these five are dropped without change, and Nothing is returned.
        If (tmode = "CW" Or tmode = "LSB" Or tmode = "USB" Or tmode = "RTTY" Or tmode = "PSK31") Then
            bmf = BandModeFrequencyFor(Frequency, tmode)
            ' TypeName of Nothing is "Nothing", so this branch means an entry already exists for
            ' this band and mode; it is updated in place and Nothing is still returned, so only
            ' newly added entries come back.
            If TypeName(bmf) = "BandModeFrequency" Then
                bmf.Frequency = Frequency
                bmf.Mode = tmode
            Else
                bmf = New BandModeFrequency
                bmf.Mode = tmode
                bmf.Frequency = Frequency
                ' An empty key adds the entry by position only; a key already present in the
                ' Collection makes Add throw.
                If Len(sKey) = 0 Then
                    mCol.Add(bmf)
                Else
                    mCol.Add(bmf, sKey)
                End If
                newbmf = bmf
                bmf = Nothing
            End If
        End If

        AddReplace = newbmf

    End Function
    Public Sub Remove(ByRef vntIndexKey As Object)

        mCol.Remove(vntIndexKey)

    End Sub
    Private Sub Class_Initialize_Renamed()


        mCol = New Collection

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Friend Sub SaveBMFs()

        Dim sSQL As String = "select * from BandModeFrequency where RadioNr = " & CInt(RadioNr) & " order by Frequency "

        AdminDb.BeginTransaction()

        ' The delete runs inside the transaction, together with the inserts.
        DeleteOldRows()

        Dim bmf As BandModeFrequency

        For Each bmf In Me
            ' Only entries whose frequency lies in a nonzero band, the same band as its BandBottom
            ' result, are written.
            If BandFor(bmf.Frequency) = BandFor(BandBottom(bmf.Frequency, "")) AndAlso BandFor(bmf.Frequency) <> 0 Then
                bmf.ToRow(RadioNr)
            End If
        Next bmf

        AdminDb.CommitTransaction()
        mCol = Nothing


    End Sub

    Public Sub DeleteOldRows()

        Dim sSQL As String = "delete from BandModeFrequency where RadioNr = " & CInt(RadioNr)
        AdminDb.ExecuteNonQuery(sSQL)

    End Sub


    Public Sub Refresh()

        'We're requesting a refresh to resync with the database
        'In principle this should not happen, but just to be safe...

        Dim DBReader As SQLiteDataReader = Nothing

        Try

            ' Removes from the last index down because Collection indices are 1-based and shift
            ' after each removal.
            For i As Short = count To 1 Step -1
                Remove(i)
            Next i

            Dim sSQL As String = "select * from BandModeFrequency where RadioNr = " & CInt(RadioNr) & " order by Frequency"

            DBReader = AdminDb.ExecuteQuery(sSQL)

            While DBReader.Read

                Dim bmf As BandModeFrequency
                bmf = New BandModeFrequency
                bmf.FromRow(DBReader)
                ' Rows go through AddReplace, so unsupported modes are skipped; with rows ordered
                ' by frequency, a later row for the same band and mode overwrites the earlier
                ' frequency.
                AddReplace(bmf.Mode, bmf.Frequency)

            End While

        Catch ex As Exception
            HandleError(ex)
        Finally
            CloseSQLiteDataReader(DBReader)
        End Try

    End Sub

    Public Sub Initialize(ByRef RadioNumber As Short)

        ' RadioNr must be set first because Refresh filters its query on it.
        RadioNr = RadioNumber

        Refresh()

    End Sub

End Class
End Namespace
