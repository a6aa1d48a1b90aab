' Forwards calls to a fldigi remote-control object handed over in Initialize, exposing its name
' and version, modem, waterfall, AFC, squelch, lock, TX/RX, macro, log-field, text-buffer, spotter
' and rig functions as thin methods that mostly return fldigi's answer unchanged. Initialize has
' to run first, because every other method goes through m_FLDIGI. A few methods keep state between
' calls. sGetTRXStatus caches the TRX state that sGetRXText uses to choose between received and
' transmitted data. sGetRXTextold and nClearRX share RxPtr to read the receive buffer piece by
' piece. sGetVersionOnceUp retries sGetVersion while a freshly started fldigi does not answer, and
' ConvertFldigiModeToADIF maps fldigi modem names to ADIF mode names.
Option Explicit On
Namespace AlleRel.Net
Public Class clsFldigiXMLRPC
    Const HostURL = "127.0.0.1"
    ''' <summary>
    ''' Public flag that is True only while sGetRXTextold is reading the receive buffer; it is reset
    ''' to False when that method leaves, including after an error.
    ''' </summary>
    Public holdTX As Boolean
    ''' <summary>
    ''' Offset in fldigi's receive text of the first character sGetRXTextold has not yet returned;
    ''' Initialize, nClearRX and a buffer found shorter than it all reset it to 0.
    ''' </summary>
    Dim RxPtr As Long
    Dim hostport As Integer
    ''' <summary>
    ''' Scratch holder for the name read by bIsRunning.
    ''' </summary>
    Dim Result As String
    ''' <summary>
    ''' Last TRX state read by sGetTRXStatus; sGetRXText reads only this value and makes no query of
    ''' its own, so it is Nothing until sGetTRXStatus has run.
    ''' </summary>
    Dim FldigiTRXStatus As String
    Dim FldigiVersion As String
    ''' <summary>
    ''' Remote fldigi object that every method forwards to; only Initialize sets it, so any call
    ''' made before Initialize fails on a null reference.
    ''' </summary>
    Dim m_FLDIGI As IXDENIA_LIB.FLDIGI.FLDIGI

    Public Function bIsRunning() As Boolean

        ' A missing or empty name has length 0 and gives False; Len of Nothing is 0 in Visual
        ' Basic.
        Result = m_FLDIGI.Fldigi_Name()
        If Len(Result) > 0 Then bIsRunning = True Else bIsRunning = False

    End Function

    Public Function sGetName() As String

        sGetName = m_FLDIGI.Fldigi_Name()

    End Function

    Public Function sGetVersion() As String

        Dim tempstring As String

        tempstring = m_FLDIGI.Fldigi_Version()
        ' Dots and commas are removed so the version becomes a run of digits, e.g. "4.1.23" gives
        ' "4123"; the stripped text is returned, and it is also kept in FldigiVersion when not
        ' empty.
        tempstring = Replace(tempstring, ".", "")
        tempstring = Replace(tempstring, ",", "")
        If tempstring <> "" Then FldigiVersion = tempstring Else FldigiVersion = 0
        sGetVersion = tempstring


    End Function

    ''' <summary>
    ''' The version, asked again while the Fldigi started as fldigiProcess runs and does not answer
    ''' yet. A Fldigi with no fldigi_def.xml in its config folder (the folder it is started in)
    ''' shows its setup wizard first and serves XML-RPC after it, so it is asked until it answers;
    ''' one with its config answers within seconds (over twenty on a busy machine), so it is asked
    ''' for 60 seconds at most.
    ''' </summary>
    Public Function sGetVersionOnceUp(ByVal fldigiProcess As Process) As String
        ' Without a process there is nothing to wait for, so firstStart is False and the filter
        ' below lets the first WebException through.
        Dim firstStart As Boolean = fldigiProcess IsNot Nothing AndAlso Not IO.File.Exists(IO.Path.Combine(fldigiProcess.StartInfo.WorkingDirectory, "fldigi_def.xml"))
        Dim giveUp As Date = Now.AddSeconds(60)
        Do
            Try
                ' Each try returns as soon as fldigi answers; only the filter decides whether a
                ' failure leads to another try.
                Return sGetVersion()
            Catch ex As System.Net.WebException When fldigiProcess IsNot Nothing AndAlso Not fldigiProcess.HasExited AndAlso (firstStart OrElse Now < giveUp)
                ' Pause of 250 ms between tries, so a fully waited minute makes at most about 240
                ' requests.
                CW.sSleep(250)
            End Try
        Loop
    End Function

    Public Function sGetNameVersion() As String

        sGetNameVersion = m_FLDIGI.Fldigi_Name_Version()

    End Function

    Public Function sGetConfigDirectory() As String

        sGetConfigDirectory = m_FLDIGI.Fldigi_Config_Dir()

    End Function

    Public Function sGetModemName() As String

        sGetModemName = m_FLDIGI.Modem_Get_Name()

    End Function

    Public Sub AGetModemNames()


    End Sub

    Public Function iGetModemId() As Integer

        iGetModemId = m_FLDIGI.Modem_Get_ID()

    End Function

    Public Function iGetModemMaxId() As Integer

        iGetModemMaxId = m_FLDIGI.Modem_Get_Max_ID()

    End Function

    Public Function sSetModembyName(ModemName As String) As String

        sSetModembyName = m_FLDIGI.Modem_Set_By_Name(ModemName)

    End Function

    Public Function iSetModembyID(ModemID As Integer) As Integer

        iSetModembyID = m_FLDIGI.Modem_Set_By_ID(ModemID)

    End Function

    Public Function iSetModemCarrier(ModemCarrier As Integer) As Integer

        iSetModemCarrier = m_FLDIGI.Modem_Set_Carrier(ModemCarrier)

    End Function

    Public Function iIncModemCarrier(Increment As Integer) As Integer

        ' Reads the carrier and writes it back plus Increment as two separate calls, e.g. 1500
        ' with Increment 10 sets 1510; a negative Increment lowers it.
        iIncModemCarrier = m_FLDIGI.Modem_Set_Carrier(m_FLDIGI.Modem_Get_Carrier() + Increment)

    End Function

    Public Function iGetModemCarrier() As Integer

        iGetModemCarrier = m_FLDIGI.Modem_Get_Carrier()

    End Function

    Public Function iGetModemAFCRange() As Integer

        iGetModemAFCRange = m_FLDIGI.Modem_Get_AFC_Search_Range()

    End Function

    Public Sub iSetModemAFCRange(AFCRange As Integer)

        m_FLDIGI.Modem_Set_AFC_Search_Range(AFCRange)

    End Sub

    Public Function iIncModemAFCRange(Increment As Integer) As Integer

        iIncModemAFCRange = m_FLDIGI.Modem_Inc_AFC_Search_Range(Increment)

    End Function

    Public Function iGetModemRXBandwidth() As Integer

        Dim tempstring As String

        tempstring = sGetModemName()
        ' Bandwidth is read only for the CW modem or a modem whose name contains "HELL", e.g.
        ' "FELDHELL"; every other modem returns 0 without asking fldigi for a bandwidth.
        If tempstring = "CW" Or InStr(tempstring, "HELL") > 0 Then
            iGetModemRXBandwidth = m_FLDIGI.Modem_Get_Bandwidth()
        Else
            iGetModemRXBandwidth = 0
        End If

    End Function

    Public Function iSetModemRXBandwidth(BandWidth As Integer) As Integer

        Dim tempstring As String

        tempstring = sGetModemName()
        ' Same modem test as iGetModemRXBandwidth; for other modems the value is dropped, and the
        ' result is 0 in every case.
        If tempstring = "CW" Or InStr(tempstring, "HELL") > 0 Then

            m_FLDIGI.Modem_Set_Bandwidth(BandWidth)
        End If
        iSetModemRXBandwidth = 0

    End Function

    Public Sub iIncModemRXBandwidth(Increment As Integer)

        Dim tempstring As String

        tempstring = sGetModemName()
        ' Other modems leave the bandwidth untouched.
        If tempstring = "CW" Or InStr(tempstring, "HELL") > 0 Then
            m_FLDIGI.Modem_Inc_Bandwidth(Increment)
        End If

    End Sub

    Public Function dGetModemQuality() As Double

        dGetModemQuality = m_FLDIGI.Modem_Get_Quality()

    End Function

    Public Sub ModemSearchUp()

        m_FLDIGI.Modem_Search_Up()

    End Sub

    Public Sub ModemSearchDown()

        m_FLDIGI.Modem_Search_Down()

    End Sub

    Public Function sGetStatus1() As String

        sGetStatus1 = m_FLDIGI.Main_Get_Status1()

    End Function

    Public Function sGetStatus2() As String

        sGetStatus2 = m_FLDIGI.Main_Get_Status2()

    End Function

    Public Function sGetSideBand() As String

        sGetSideBand = m_FLDIGI.Main_Get_WF_Sideband()

    End Function

    Public Function sSetWFSideBand(SideBand As String) As String

        ' fldigi's answer is not passed on; the result is always the empty string.
        m_FLDIGI.Main_Set_WF_Sideband(SideBand)
        sSetWFSideBand = ""

    End Function

    Public Function dGetRFCarrierFrequency() As Double

        dGetRFCarrierFrequency = m_FLDIGI.Main_Get_Frequency()

    End Function

    Public Sub dSetRigRFCarrierFrequency(Frequency As Double)

        ' Frequencies of 4 or below, including 0 and negative values, are ignored and the rig is
        ' not tuned.
        If Frequency > 4 Then
            m_FLDIGI.Rig_Set_Frequency(Frequency)
        End If

    End Sub

    Public Function dSetMainFrequency(Frequency As Double) As Double

        dSetMainFrequency = m_FLDIGI.Main_Set_Frequency(Frequency)

    End Function

    Public Function dIncRFCarrierFrequency(FrequencyIncrement As Double) As Double

        dIncRFCarrierFrequency = m_FLDIGI.Main_Inc_Frequency(FrequencyIncrement)

    End Function

    Public Function bGetAFCStatus() As Boolean

        bGetAFCStatus = m_FLDIGI.Main_Get_AFC

    End Function

    Public Function bSetAFCStatus(State As Boolean) As Boolean

        bSetAFCStatus = m_FLDIGI.Main_Set_AFC(State)

    End Function

    Public Function bToggleAFCStatus() As Boolean

        bToggleAFCStatus = m_FLDIGI.Main_Toggle_AFC()

    End Function

    Public Function bGetSquelchStatus() As Boolean

        bGetSquelchStatus = m_FLDIGI.Main_Get_Squelch()

    End Function

    Public Function bSetSquelchStatus(State As Boolean) As Boolean

        bSetSquelchStatus = m_FLDIGI.Main_Set_Squelch(State)

    End Function

    Public Function bToggleSquelchStatus() As Boolean

        bToggleSquelchStatus = m_FLDIGI.Main_Toggle_Squelch()

    End Function

    Public Function dGetSquelchLevel() As Double

        dGetSquelchLevel = m_FLDIGI.Main_Get_Squelch_Level()

    End Function

    Public Function dSetSquelchLevel(SquelchLevel As Double) As Double

        dSetSquelchLevel = m_FLDIGI.Main_Set_Squelch_Level(SquelchLevel)

    End Function

    Public Function dIncSquelchLevel(Increment As Double) As Double

        dIncSquelchLevel = m_FLDIGI.Main_Inc_Squelch_Level(Increment)

    End Function

    Public Function bGetReverseStatus() As Boolean

        bGetReverseStatus = m_FLDIGI.Main_Get_Reverse()

    End Function

    Public Function bSetReverseStatus(State As Boolean) As Boolean

        bSetReverseStatus = m_FLDIGI.Main_Set_Reverse(State)

    End Function

    Public Function bToggleReverseStatus() As Boolean

        bToggleReverseStatus = m_FLDIGI.Main_Toggle_Reverse()

    End Function

    Public Function bGetLockStatus() As Boolean

        bGetLockStatus = m_FLDIGI.Main_Get_Lock()

    End Function

    Public Function bSetLockStatus(State As Boolean) As Boolean

        bSetLockStatus = m_FLDIGI.Main_Set_Lock(State)

    End Function

    Public Function bToggleLockStatus() As Boolean

        bToggleLockStatus = m_FLDIGI.Main_Toggle_Lock()

    End Function

    Public Function sGetTRXStatus() As String

        sGetTRXStatus = m_FLDIGI.Main_Get_TRX_Status()
        ' Cached for sGetRXText, which picks its data source from this value.
        FldigiTRXStatus = sGetTRXStatus

    End Function

    Public Sub StartTX()

        m_FLDIGI.Main_TX()

    End Sub

    Public Sub StopTX()

        m_FLDIGI.Main_RX()

    End Sub

    Public Sub Tune()

        m_FLDIGI.Main_Tune()

    End Sub

    Public Sub StartRSID(State As Boolean)

        m_FLDIGI.Main_Set_RSID(State)

    End Sub

    Public Sub AbortTX()

        m_FLDIGI.Main_Abort()

    End Sub

    Public Function iGetMaxMacroNumber() As Integer

        iGetMaxMacroNumber = m_FLDIGI.Main_Get_Max_Macro_ID()

    End Function

    Public Sub iExecuteMacroNumber(MacroId As Integer)

        Dim i As Integer

        ' The maximum is fetched on every call; an id above it returns without running anything,
        ' e.g. with a maximum of 48, id 49 is dropped.
        i = iGetMaxMacroNumber()
        If MacroId > i Then
            Exit Sub
        End If

        m_FLDIGI.Main_Run_Macro(MacroId)

    End Sub

    Public Function sGetLogFrequency() As String

        sGetLogFrequency = m_FLDIGI.Log_Get_Frequency()

    End Function

    Public Function sGetLogTimeOn() As String

        sGetLogTimeOn = m_FLDIGI.Log_Get_Time_On()

    End Function

    Public Function sGetLogTimeOff() As String

        sGetLogTimeOff = m_FLDIGI.Log_Get_Time_Off()

    End Function

    Public Function sGetLogCallsign() As String

        sGetLogCallsign = m_FLDIGI.Log_Get_Call()

    End Function

    Public Function sGetLogName() As String

        sGetLogName = m_FLDIGI.Log_Get_Name()

    End Function

    Public Function sGetLogRSTIn() As String

        sGetLogRSTIn = m_FLDIGI.Log_Get_RST_In()

    End Function

    Public Function sGetLogRSTOut() As String

        sGetLogRSTOut = m_FLDIGI.Log_Get_RST_Out()

    End Function

    Public Function sGetLogSerialNum() As String

        sGetLogSerialNum = m_FLDIGI.Log_Get_Serial_Number()

    End Function

    Public Function sGetLogState() As String

        sGetLogState = m_FLDIGI.Log_Get_State()

    End Function

    Public Function sGetLogProvince() As String

        sGetLogProvince = m_FLDIGI.Log_Get_Province()

    End Function

    Public Function sGetLogCountry() As String

        sGetLogCountry = m_FLDIGI.Log_Get_Country()

    End Function

    Public Function sGetLogQTH() As String

        sGetLogQTH = m_FLDIGI.Log_Get_QTH()

    End Function

    Public Function sGetLogBand() As String

        sGetLogBand = m_FLDIGI.Log_Get_Band()

    End Function

    Public Function sGetLogSideband() As String

        ' Reads the waterfall sideband, the same call sGetSideBand makes.
        sGetLogSideband = m_FLDIGI.Main_Get_WF_Sideband()

    End Function

    Public Function sGetLogNotes() As String

        sGetLogNotes = m_FLDIGI.Log_Get_Notes()

    End Function

    Public Function sGetLogGrid() As String

        sGetLogGrid = m_FLDIGI.Log_Get_Locator()

    End Function

    Public Function sGetLogAzimuth() As String

        sGetLogAzimuth = m_FLDIGI.Log_Get_AZ()

    End Function

    Public Sub nClearLogFields()

        m_FLDIGI.Log_Clear()

    End Sub

    Public Sub sSetLogCallsign(Callsign As String)

        m_FLDIGI.Log_Set_Call(Callsign)

    End Sub

    Public Sub sSetRigMode(Mode As String)

        m_FLDIGI.Rig_Set_Mode(Mode)

    End Sub

    Public Function iGetNumCharactersinRXBuffer() As Long

        iGetNumCharactersinRXBuffer = m_FLDIGI.Text_Get_RX_Length()

    End Function

    Public Function sGetRXTextold() As String

        ' Any error jumps to L0 so holdTX is cleared; the function then returns whatever was
        ' assigned (Nothing if the read itself failed), and RxPtr is not advanced.
        On Error GoTo L0

        Dim len1 As Long

        holdTX = True
        len1 = iGetNumCharactersinRXBuffer()
        ' A length below RxPtr means the buffer was emptied elsewhere, so reading restarts at 0;
        ' e.g. RxPtr 500 with a length of 20 reads the 20 characters from offset 0.
        If len1 < RxPtr Then RxPtr = 0
        ' Only new text is fetched: with RxPtr 100 and a length of 150, the 50 characters from
        ' offset 100 are returned and RxPtr becomes 150.
        sGetRXTextold = m_FLDIGI.Text_Get_RX(RxPtr, len1 - RxPtr)
        RxPtr = len1
        ' Past 30000 characters the remote buffer is emptied and RxPtr goes back to 0 through
        ' nClearRX, so the next call starts on the fresh buffer.
        If len1 > 30000 Then

            nClearRX()

        End If
L0:
        holdTX = False

    End Function

    Public Sub nClearRX()

        m_FLDIGI.Text_Clear_RX()
        ' Keeps RxPtr in step with the emptied buffer so sGetRXTextold does not ask for text
        ' beyond its end.
        RxPtr = 0

    End Sub

    Public Sub sAddStringtoTXBuffer(TXString As String)

        m_FLDIGI.Text_Add_TX(TXString)

    End Sub
    Public Sub sAddByteStringtoTXBuffer(TXString As String)

        m_FLDIGI.Text_Add_TX_Bytes(TXString)

    End Sub

    Public Sub nClearTX()

        m_FLDIGI.Text_Clear_TX()

    End Sub

    Public Function bGetAutoSpotterStatus() As Boolean

        bGetAutoSpotterStatus = m_FLDIGI.Spot_Get_Auto()

    End Function

    Public Function bSetAutoSpotterStatus(State As Boolean) As Boolean

        bSetAutoSpotterStatus = m_FLDIGI.Spot_Set_Auto(State)

    End Function

    Public Function bToggleAutoSpotterStatus() As Boolean

        bToggleAutoSpotterStatus = m_FLDIGI.Spot_Toggle_Auto()

    End Function

    Public Function iGetNumCallsSpotted() As Integer

        iGetNumCallsSpotted = m_FLDIGI.Spot_PSKrep_Get_Count()

    End Function

    ''' <summary>
    ''' Must run before any other method; it also restarts incremental reading at offset 0, and the
    ''' port is only stored.
    ''' </summary>
    Public Sub Initialize(port As Integer, t_Fldigi As IXDENIA_LIB.FLDIGI.FLDIGI)

        RxPtr = 0
        hostport = port
        m_FLDIGI = t_Fldigi

    End Sub

    Public Function ConvertFldigiModeToADIF(aStr As String) As String

        Dim mode As String

        mode = ""

        ' The name is tested exactly against each case in turn, and names that match none are
        ' returned unchanged, e.g. "BPSK31" gives "PSK31" while "RTTY" stays "RTTY".
        If aStr = "BPSK31" Then
            mode = "PSK31"
        End If

        If aStr = "BPSK63" Then
            mode = "PSK63"
        End If

        If aStr = "BPSK125" Then
            mode = "PSK125"
        End If

        If aStr = "BPSK250" Then
            mode = "PSK250"
        End If

        If aStr = "QPSK31" Then
            mode = "QPSK31"
        End If

        If aStr = "QPSK63" Then
            mode = "QPSK63"
        End If

        If aStr = "QPSK125" Then
            mode = "QPSK125"
        End If

        If aStr = "QPSK250" Then
            mode = "QPSK250"
        End If

        If aStr = "DomEX4" Then
            mode = "DOMINO"
        End If

        If aStr = "DomEX5" Then
            mode = "DOMINO"
        End If

        If aStr = "DomEX8" Then
            mode = "DOMINO"
        End If

        If aStr = "DomEX11" Then
            mode = "DOMINO"
        End If

        If aStr = "DomEX22" Then
            mode = "DOMINO"
        End If

        If aStr = "FELDHELL" Then
            mode = "HELL"
        End If

        If aStr = "SLOWHELL" Then
            mode = "HELL"
        End If

        If aStr = "HELLX5" Then
            mode = "HELL"
        End If

        If aStr = "HELLX9" Then
            mode = "HELL"
        End If

        If aStr = "FSK-HELL" Then
            mode = "FMHELL"
        End If

        If aStr = "FSK-H105" Then
            mode = "FMHELL"
        End If

        If aStr = "HELL80" Then
            mode = "HELL80"
        End If

        ' MFSK-4, -11, -16, -22, -31, -32 and -64 all map to MFSK16; only MFSK-8 keeps its own
        ' name.
        If aStr = "MFSK-4" Then
            mode = "MFSK16"
        End If

        If aStr = "MFSK-8" Then
            mode = "MFSK8"
        End If

        If aStr = "MFSK-16" Then
            mode = "MFSK16"
        End If

        If aStr = "MFSK-11" Then
            mode = "MFSK16"
        End If

        If aStr = "MFSK-22" Then
            mode = "MFSK16"
        End If

        If aStr = "MFSK-31" Then
            mode = "MFSK16"
        End If

        If aStr = "MFSK-32" Then
            mode = "MFSK16"
        End If

        If aStr = "MFSK-64" Then
            mode = "MFSK16"
        End If

        If aStr = "MT63-500" Then
            mode = "MT63"
        End If

        If aStr = "MT63-1XX" Then
            mode = "MT63"
        End If

        If aStr = "MT63-2XX" Then
            mode = "MT63"
        End If

        If aStr = "THOR4" Then
            mode = "THOR"
        End If

        If aStr = "THOR5" Then
            mode = "THOR"
        End If

        If aStr = "THOR8" Then
            mode = "THOR"
        End If

        If aStr = "THOR11" Then
            mode = "THOR"
        End If

        If aStr = "THOR16" Then
            mode = "THOR"
        End If

        If aStr = "THOR22" Then
            mode = "THOR"
        End If

        If aStr = "THROB1" Then
            mode = "THRB"
        End If

        If aStr = "THROB2" Then
            mode = "THRB"
        End If

        If aStr = "THROB4" Then
            mode = "THRB"
        End If

        If aStr = "THRBX1" Then
            mode = "THRBX"
        End If

        If aStr = "THRBX2" Then
            mode = "THRBX"
        End If

        If aStr = "THRBX4" Then
            mode = "THRBX"
        End If

        ' Tested last, so any name containing "OLIVIA", e.g. "OLIVIA-8-250", becomes "OLIVIA".
        If InStr(aStr, "OLIVIA") > 0 Then
            mode = "OLIVIA"
        End If

        ' An empty input also comes back empty through this step.
        If mode = "" Then
            mode = aStr
        End If

        ConvertFldigiModeToADIF = mode

    End Function

    Public Sub FldigiTerminate()

        m_FLDIGI.Fldigi_Terminate(1)

    End Sub

    Public Sub nReleaseRigControl()

        ' Debian's fldigi (4.1) has no rig.release_control and answers with a fault: there is no
        ' control to give back, and the engine is still closed after it.
        Try
            ' Only InvalidOperationException is swallowed; any other failure still reaches the
            ' caller.
            m_FLDIGI.Rig_Release_Control()
        Catch ex As InvalidOperationException
        End Try

    End Sub

    Public Sub nTakeRigControl()

        m_FLDIGI.Rig_Take_Control()

    End Sub


    Public Function sGetRXText() As String
        sGetRXText = ""
        ' Depends on the state cached by the last sGetTRXStatus call. "rx" reads received data,
        ' and "tx" or "tune" reads transmitted data. Any other value, including none yet, returns
        ' the empty string.
        Select Case FldigiTRXStatus

            Case "rx"

                sGetRXText = m_FLDIGI.RX_Get_Data()

            Case "tx", "tune"

                sGetRXText = m_FLDIGI.TX_Get_Data()

            Case Else


        End Select

    End Function

End Class
End Namespace
