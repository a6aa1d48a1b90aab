Imports System.Data.SQLite

Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' The speech task of the {TTS} macro; each message waits for the one before.
    ''' </summary>
    Private ttsTask As Threading.Tasks.Task

    ''' <summary>
    ''' Sends the CW announcement of an event (DUPE, QSOERROR, MULT, MULTIMULT, ISSPLIT) to the CW
    ''' sound generator, with the text set for it in the Audio window.
    ''' </summary>
    Public Sub StartCwAnnounce(ByVal kind As String)
        If CWSound Is Nothing Then Return
        Dim text As String
        Select Case UCase(kind)
            Case "DUPE" : text = DupeCWString
            Case "QSOERROR" : text = QSOErrorCWString
            Case "MULT" : text = MultCWString
            Case "MULTIMULT" : text = MultiMultCWString
            Case "ISSPLIT" : text = IsSplitCWString
            Case Else : Return
        End Select
        If Len(text) > 0 Then CWSound.Announcement = text
    End Sub

    ''' <summary>
    ''' True for an assisted category (spots may be used).
    ''' </summary>
    Public Function IsAssisted() As Boolean
        Return Station IsNot Nothing AndAlso Station.CurrentContestInstance IsNot Nothing AndAlso Station.CurrentContestInstance.IsAssistedContestCategory()
    End Function

    ''' <summary>
    ''' True in SO2R while the keyboard is on a radio of its own port (not a VFO of an SO2V pair).
    ''' </summary>
    Public Function FocusedRadioIsSO2R() As Boolean
        If Not IsSO2R OrElse Station Is Nothing Then Return False
        Dim r As RadioInterface = Station.FocusRadio()
        Return r IsNot Nothing AndAlso r.RadioInterfaceType = RadioInterface.RadioInterfaceTypes.SO2RDirect
    End Function

    ''' <summary>
    ''' Warns in a radio's entry window when the radio is tuned outside the amateur bands, where no
    ''' licence allows transmitting.
    ''' </summary>
    Public Sub CheckUnlicensedFrequency()
        If Station Is Nothing Then Return
        For Each r As RadioInterface In {Station.leftRadio, Station.rightRadio}
            If r Is Nothing Then Continue For
            Dim f As Double = r.Frequency()
            If f > 0 AndAlso IsOutOfBand(f) Then
                ShowStatus(Format(f, "0.0") & " is outside the amateur bands", True, False, r.RadioNr)
            End If
        Next
    End Sub

#Region "Phonetics"

    ''' <summary>
    ''' The standard phonetics (type PHONETICS of the lookup table) over the ITU alphabet.
    ''' </summary>
    Public Sub LoadPhonetics()
        PHONETICS = LoadPhoneticTable(PHONETICSDefault, "PHONETICS")
    End Sub

    ''' <summary>
    ''' The alternate phonetics (type ALTPHONET) over the common alternate words.
    ''' </summary>
    Public Sub LoadAltPhonetics()
        AltPHONETICS = LoadPhoneticTable(AltPHONETICSDefault, "ALTPHONET")
    End Sub

    Private Function LoadPhoneticTable(ByVal defaults As Dictionary(Of String, String), ByVal lookupType As String) As Dictionary(Of String, String)
        Dim table As New Dictionary(Of String, String)(defaults)
        Try
            Using rdr As SQLiteDataReader = AdminDb.LookupTable.SelectByType(lookupType, "", "")
                While rdr.Read
                    table(CStr(rdr.Item("abbreviation"))) = CStr(rdr.Item("key"))
                End While
            End Using
        Catch ex As Exception
            HandleError(ex)
        End Try
        Return table
    End Function

    ''' <summary>
    ''' The defaults the phonetic tables start from, and the empty tables the {TTS} macro fills on
    ''' first use.
    ''' </summary>
    Private Sub InitializePhoneticDefaults()
        PHONETICSDefault = PhoneticTable("ALFA BRAVO CHARLIE DELTA ECHO FOXTROT GOLF HOTEL INDIA JULIETT KILO LIMA MIKE NOVEMBER OSCAR PAPA QUEBEC ROMEO SIERRA TANGO UNIFORM VICTOR WHISKEY XRAY YANKEE ZULU")
        AltPHONETICSDefault = PhoneticTable("AMERICA BOSTON CANADA DENMARK ENGLAND FRANCE GERMANY HONOLULU ITALY JAPAN KILOWATT LONDON MEXICO NORWAY ONTARIO PORTUGAL QUEBEC RADIO SANTIAGO TOKYO UNITED VICTORIA WASHINGTON XRAY YOKOHAMA ZANZIBAR")
        LetterPHONETICSDefault = New Dictionary(Of String, String)
        For Each c As Char In "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789"
            LetterPHONETICSDefault(c.ToString()) = c.ToString()
        Next
        PHONETICS = New Dictionary(Of String, String)
        AltPHONETICS = New Dictionary(Of String, String)
        LetterPHONETICS = New Dictionary(Of String, String)
    End Sub

    ''' <summary>
    ''' A to Z from the words given, the digits spoken as numbers, and "/" as STROKE.
    ''' </summary>
    Private Function PhoneticTable(ByVal words As String) As Dictionary(Of String, String)
        Dim table As New Dictionary(Of String, String)
        Dim w() As String = words.Split(" "c)
        For i As Integer = 0 To 25
            table(ChrW(AscW("A"c) + i).ToString()) = w(i)
        Next
        Dim digits() As String = {"ZERO", "ONE", "TWO", "THREE", "FOUR", "FIVE", "SIX", "SEVEN", "EIGHT", "NINE"}
        For i As Integer = 0 To 9
            table(i.ToString()) = digits(i)
        Next
        table("/") = "STROKE"
        Return table
    End Function

#End Region

End Module
End Namespace
