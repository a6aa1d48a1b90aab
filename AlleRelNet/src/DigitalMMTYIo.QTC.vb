Imports System.Data.SQLite

Namespace AlleRel.Net
''' <summary>
''' Logging the rows of the QTC window (WAE): each QTC row becomes a contact of the QTC partner in
''' the log, as the WAE contest reads them (Exchange1 RQTC or SQTC, series in MiscText, QTC time in
''' SNT, QTC call in RCV, QTC number in NR and SentNR).
''' </summary>
Partial Module DigitalMMTYIo

    Private lastQTCLogged As Date = Date.MinValue

    ''' <summary>
    ''' Logs one row (time, call, number) of the QTC window as a QTC contact: Exchange1 RQTC when
    ''' receiving, SQTC when sending (QTCMode), the header ("series/count") as MiscText, on the
    ''' frequency, mode and radio of the window's radio. The partner is qtcCall, else the contact's
    ''' call, else the text of the radio's call box. A row already in the log is not logged again;
    ''' a row the contest rules reject is not logged and the status bar says why. True when the
    ''' row is in the log.
    ''' </summary>
    Public Function SaveQTC(ByVal c As Contact, ByVal qtcCall As String, ByVal w As QTCWindow, ByVal line As Integer) As Boolean
        Try
            Dim radioNr As Integer = If(w.MyInterfacenr = 2, 2, 1)
            If c Is Nothing Then c = Station.CurrentContact(radioNr)
            Dim partner As String = Trim(qtcCall & "")
            If partner.Length = 0 AndAlso c IsNot Nothing Then partner = Trim(c.CallSign & "")
            If partner.Length = 0 Then partner = Trim(Station.Inputs(radioNr).CurrentCallLetters)
            If partner.Length = 0 Then Return False

            Dim qso As New Contact
            If c IsNot Nothing Then qso.CopyFrom(c)
            qso.SetIdProperty(Guid.NewGuid())
            qso.CallSign = UCase(partner)
            qso.UpdateContactInfoOn(Station.RadioFor(radioNr))
            If qso.Timestamp <= lastQTCLogged Then qso.Timestamp = lastQTCLogged.AddSeconds(1)
            qso.Exchange1 = If(QTCMode = "SQTC", "SQTC", "RQTC")
            qso.MiscText = UCase(Trim(w.QTCHeader.Text))
            qso.SNT = Trim(w.QTCLinesA(line).Text)
            qso.RCV = UCase(Trim(w.QTCLinesB(line).Text))
            qso.NR = CInt(Val(w.QTCLinesC(line).Text))
            qso.SentNR = qso.NR
            qso.Op = CurrentOperator

            Dim p As New List(Of SQLiteParameter) From {
                New SQLiteParameter("@ContestNR", qso.ContestNR), New SQLiteParameter("@Call", qso.CallSign),
                New SQLiteParameter("@Exchange1", qso.Exchange1), New SQLiteParameter("@MiscText", qso.MiscText),
                New SQLiteParameter("@SNT", qso.SNT), New SQLiteParameter("@RCV", qso.RCV), New SQLiteParameter("@NR", qso.NR)}
            Dim logged As Object = DXLogDb.ExecuteScalar("Select count(*) from DXLog where ContestNR = @ContestNR and Call = @Call and Exchange1 = @Exchange1 " &
                                                         "and MiscText = @MiscText and SNT = @SNT and RCV = @RCV and NR = @NR", p)
            If logged IsNot Nothing AndAlso Not IsDBNull(logged) AndAlso CInt(logged) > 0 Then Return True

            Dim ruleError As String = Station.CurrentContest.QsoErrorString(qso)
            If Len(ruleError) > 0 Then
                ShowStatus("QTC " & qso.RCV & " was not logged: " & ruleError, True, True, radioNr, False)
                Return False
            End If

            qso.LogContact()
            lastQTCLogged = qso.Timestamp
            qso.BroadcastContactIfEnabled()
            If IsMultiUser AndAlso MultiOpMgr IsNot Nothing AndAlso IsLogQsAtAllStations Then MultiOpMgr.SendQSO(qso)
            Return True
        Catch ex As Exception
            HandleError(ex, "", "SaveQTC", "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Logs every filled row of the QTC window at once (the whole series, as in RTTY); rows already
    ''' in the log are left as they are.
    ''' </summary>
    Public Sub SaveQTCold(ByVal c As Contact, ByVal qtcCall As String, ByVal w As QTCWindow)
        For i As Integer = 0 To 9
            If w.QTCLinesA(i) Is Nothing Then Continue For
            If Len(Trim(w.QTCLinesA(i).Text & w.QTCLinesB(i).Text & w.QTCLinesC(i).Text)) = 0 Then Continue For
            SaveQTC(c, qtcCall, w, i)
        Next
    End Sub

End Module
End Namespace
