' Turns stored settings and menu choices into short command strings and hands each one to the host
' form's SendCommand1 for sending. Every string is a comma-separated list of decimal numbers in
' which 128 comes before each payload byte, so a one-byte command reads " 128, 137" and a two-byte
' one reads " 128, 235, 128, 2". InitHostForm must run first, because every sender and every menu
' update goes through the late-bound Hostform object. InitializeDXP38 then sends the whole setup
' in a fixed order. Several setters read a value with CommonWithPost.GetCYRETECSetting, pick a
' byte from it, and tick the matching pair or trio of host menu items.
Namespace AlleRel.Net
Public Class Dxp38TNC


    ''' <summary>
    ''' Holds the hex text of 128, the same value that every command writes as Str$(128) before each
    ''' payload byte.
    ''' </summary>
    Const CmdStr As String = "&H80"
    ''' <summary>
    ''' Set by InitHostForm and used only through late binding, so at run time it must expose
    ''' SendCommand, SendCommand1, Form_Resize, Tuningind and the mnuTNC menu items, or the calls
    ''' fail with a missing-member error.
    ''' </summary>
    Private Hostform As Object
    ''' <summary>
    ''' Receive window number stored by InitHostForm; HardwareReset acts on it only when it is above
    ''' 10.
    ''' </summary>
    Private RXWinNR As Int16
    Public TempString As String
    Public TNCTrap As Boolean
    Public FreqCount As Boolean
    Private Center As Integer
    Private CenterAdj As Integer
    Public SearchStr As String
    Public BypassSearch As Boolean
    Dim zeroBuffer As Boolean
    Dim ZeroHoldBuffer As String
    ''' <summary>
    ''' Shared scratch field for the command string being built; each sender overwrites it
    ''' completely before calling SendCommand1, so no command depends on an earlier value.
    ''' </summary>
    Dim TmpStr As String
    Private DXPisSending As Boolean

    Sub Figures()
        Dim b28ASC As String = "808A"
        ' Right$ keeps only the last two hex digits of the four-digit code; the leading 80 is
        ' never taken from this text, because 128 is written separately.
        Dim b8Asc As String = "&H" + Right$(b28ASC, 2)
        ' Str$ adds a leading space to positive numbers, so this builds " 128, 138". The "&H" text
        ' is turned into its decimal value by Chr and then Asc.
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        ' The extra parentheses make TmpStr an expression, so the ByRef parameter of SendCommand1
        ' cannot write back into this field.
        SendCommand1((TmpStr))
    End Sub

    ''' <summary>
    ''' Sends byte &amp;H09, giving " 128, 9", then blocks the calling thread for five seconds in
    ''' two sleeps before touching the receive window.
    ''' </summary>
    Sub HardwareReset()
        Dim b28ASC As String = "8009"
        Dim b8Asc As String = "&H" + Right$(b28ASC, 2)
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
        CW.sSleep(3000)
        CW.sSleep(2000)
        ' Window numbers of 10 or less are left alone; larger ones are passed to
        ' ReopenRXWindowAfterClose.
        If RXWinNR > 10 Then
            DigitalMMTYIo.ReopenRXWindowAfterClose(RXWinNR)
        End If
    End Sub

    ''' <summary>
    ''' Must be called before any other method here, since every sender and menu update dereferences
    ''' Hostform; it also clears BypassSearch.
    ''' </summary>
    Sub InitHostForm(theHostForm As Object, RXNr As Int16)
        Hostform = theHostForm
        RXWinNR = RXNr
        BypassSearch = False
    End Sub

    ''' <summary>
    ''' Sends each setting in this fixed order with a 250 ms pause after every step; the 16 pauses
    ''' alone block the calling thread for four seconds, plus the time of the host calls.
    ''' </summary>
    Sub InitializeDXP38()
        SetFSKMode()
        CW.sSleep(250)
        SetRTTYMode()
        CW.sSleep(250)
        SetPTTDelay()
        CW.sSleep(250)
        SetPTToffDelay()
        CW.sSleep(250)
        SetSquelchLevel()
        CW.sSleep(250)
        SetTuningInd()
        CW.sSleep(250)
        SetFilterWidth()
        CW.sSleep(250)
        SetFSKPolarity()
        CW.sSleep(250)
        SetBaudRate()
        CW.sSleep(250)
        SetToneFreqs()
        CW.sSleep(250)
        SetToneSense()
        CW.sSleep(250)
        SetUSOS()
        CW.sSleep(250)
        SetRFGain()
        CW.sSleep(250)
        SetDiddles()
        CW.sSleep(250)
        Letters()
        CW.sSleep(250)
        SetEcho()
        CW.sSleep(250)

        ' Val turns a non-numeric setting into 0, and its Double result is rounded when it is
        ' stored in the Integer field.
        CenterAdj = Val(CommonWithPost.GetCYRETECSetting("DXP38TuningIndCenter", "0"))
    End Sub

    ''' <summary>
    ''' Sends &amp;H89, giving " 128, 137".
    ''' </summary>
    Sub Letters()
        Dim b28ASC As String = "8089"
        Dim b8Asc As String = "&H" + Right$(b28ASC, 2)
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
    End Sub

    ''' <summary>
    ''' &amp;H0E gives " 128, 14"; PTTOn below sends &amp;H0D, giving " 128, 13".
    ''' </summary>
    Sub PTTOff()
        Dim b28ASC As String = "800E"
        Dim b8Asc As String = "&H" + Right$(b28ASC, 2)
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub PTTOn()
        Dim b28ASC As String = "800D"
        Dim b8Asc As String = "&H" + Right$(b28ASC, 2)
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
    End Sub

    ''' <summary>
    ''' Passes both strings unchanged to the host form's method of the same name.
    ''' </summary>
    Sub SendCommand(ByVal CmdData As String, ByVal substr As String)
        Hostform.SendCommand(CmdData, substr)
    End Sub

    ''' <summary>
    ''' Every command built in this class ends in this one call to the host.
    ''' </summary>
    Sub SendCommand1(ByRef CmdData As String)
        Hostform.SendCommand1(CmdData)
    End Sub

    ''' <summary>
    ''' Sends prefix &amp;HE4 (228) followed by the stored value; for example, a setting of 3
    ''' becomes "8003", then "&amp;H03", giving " 128, 228, 128, 3".
    ''' </summary>
    Sub SetBaudRate()
        Dim B25ASC As String = ""
        Dim B8Asc As String
        Dim B16Asc As String
        Dim B15Asc As Integer
        B15Asc = Val(CommonWithPost.GetCYRETECSetting("DXP38BaudRate", "0"))
        ' Every case builds the same text; for a value outside 0 to 5, B25ASC stays empty and
        ' B8Asc is just "&H" with no digits.
        Select Case B15Asc
            Case 0
                B25ASC = "800" + Trim((CStr(B15Asc)))
            Case 1
                B25ASC = "800" + Trim((CStr(B15Asc)))
            Case 2
                B25ASC = "800" + Trim((CStr(B15Asc)))
            Case 3
                B25ASC = "800" + Trim((CStr(B15Asc)))
            Case 4
                B25ASC = "800" + Trim((CStr(B15Asc)))
            Case 5
                B25ASC = "800" + Trim((CStr(B15Asc)))
        End Select
        B8Asc = "&H" + Right$(B25ASC, 2)
        B16Asc = "&HE4"
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(B16Asc))) + "," + Str$(128) + "," + Str$(Asc(Chr(B8Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub SetDiddles()
        Dim B25ASC As String = ""
        Dim B8Asc As String
        ' Reads the same DXP38FSKPolarity key as SetFSKPolarity, so both follow one setting: 0
        ' sends &HD1 (209) and 1 sends &HC1 (193); any other value leaves B25ASC empty.
        Select Case Val(CommonWithPost.GetCYRETECSetting("DXP38FSKPolarity", "0"))
            Case 0
                B25ASC = "80" + "D1"
            Case 1
                B25ASC = "80" + "C1"
        End Select
        B8Asc = "&H" + Right$(B25ASC, 2)
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(B8Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub SetEcho()
        ' Setting 0 calls SetEchoOn (&H59, 89) and setting 1 calls SetEchoOff (&H49, 73), and the
        ' menu pair is ticked to match; any other value sends nothing and leaves the menus
        ' unchanged.
        Select Case Val(CommonWithPost.GetCYRETECSetting("DXP38Echo", "0"))
            Case 0
                SetEchoOn()
                Hostform.mnuTNCEchoControl0.checked = True
                Hostform.mnuTNCEchoControl1.checked = False
            Case 1
                SetEchoOff()
                Hostform.mnuTNCEchoControl0.checked = False
                Hostform.mnuTNCEchoControl1.checked = True
        End Select
    End Sub

    Sub SetEchoOff()
        Dim b28ASC As String = "8049"
        Dim b8Asc As String = "&H" + Right$(b28ASC, 2)
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub SetEchoOn()
        Dim b28ASC As String = "8059"
        Dim b8Asc As String = "&H" + Right$(b28ASC, 2)
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub SetFilterWidth()
        ' CInt rounds the Val result, so a stored 1.6 selects case 2; the default of 2 picks the
        ' wide setter, and values outside 0 to 2 send nothing.
        Select Case CInt(Val(CommonWithPost.GetCYRETECSetting("DXP38FilterWidth", "2")))

            Case 0
                SetFilterWidthNarrow()
                Hostform.mnuTNCSetFilterWidth0.Checked = True
                Hostform.mnuTNCSetFilterWidth1.Checked = False
                Hostform.mnuTNCSetFilterWidth2.Checked = False
            Case 1  'MID
                SetFilterWidthMid()
                Hostform.mnuTNCSetFilterWidth0.Checked = False
                Hostform.mnuTNCSetFilterWidth1.Checked = True
                Hostform.mnuTNCSetFilterWidth2.Checked = False

            Case 2  'WIDE
                SetFilterWidthWide()
                Hostform.mnuTNCSetFilterWidth0.Checked = False
                Hostform.mnuTNCSetFilterWidth1.Checked = False
                Hostform.mnuTNCSetFilterWidth2.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' The three width setters share prefix &amp;HEB (235) and differ only in the last byte: narrow
    ''' sends 0, mid sends 1 and wide sends 2.
    ''' </summary>
    Sub SetFilterWidthMid()
        Dim b28ASC As String = "8001"
        Dim b8Asc As String = "&H" + Right$(b28ASC, 2)
        Dim b16Asc As String = "&HEB"
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b16Asc))) + "," + Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))

    End Sub

    Sub SetFilterWidthNarrow()
        Dim b28ASC As String = "8000"
        Dim b8Asc As String = "&H" + Right$(b28ASC, 2)
        Dim b16Asc As String = "&HEB"
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b16Asc))) + "," + Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
    End Sub


    Sub SetFilterWidthWide()
        Dim b28ASC As String = "8002"
        Dim b8Asc As String = "&H" + Right$(b28ASC, 2)
        Dim b16Asc As String = "&HEB"
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b16Asc))) + "," + Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
    End Sub

    ''' <summary>
    ''' Sends &amp;H84 (132); InitializeDXP38 sends this before SetRTTYMode's &amp;H85 (133).
    ''' </summary>
    Sub SetFSKMode()
        Dim b28ASC As String = "8084"
        Dim b8Asc As String = "&H" + Right$(b28ASC, 2)
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub SetFSKPolarity()
        Dim B25ASC As String = ""
        Dim B8Asc As String
        ' THIS IS FSK/AFSK/MFSK Polarity normal/reverse, Computer Control only 
        Select Case Val(CommonWithPost.GetCYRETECSetting("DXP38FSKPolarity", "0"))
            Case 0
                B25ASC = "80" + "DB"
            Case 1
                B25ASC = "80" + "CB"
        End Select
        B8Asc = "&H" + Right$(B25ASC, 2)
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(B8Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub SetPTTDelay()
        Dim B25ASC As String
        Dim B8Asc As String
        Dim B16Asc As String
        Dim B15Asc As Integer
        ' Only the last two decimal digits are kept and then read as hex, so a stored 12 gives
        ' "80012", then "&H12", and byte 18; the default of 1 gives byte 1.
        B15Asc = Val(CommonWithPost.GetCYRETECSetting("DXP38PTTDelay", "1"))
        B25ASC = "800" + Trim((CStr(B15Asc)))
        B8Asc = "&H" + Right$(B25ASC, 2)
        ' THIS IS TO SET TRANSMIT DELAY
        B16Asc = "&HE3"
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(B16Asc))) + "," + Str$(128) + "," + Str$(Asc(Chr(B8Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub SetPTToffDelay()
        Dim B25ASC As String
        Dim B8Asc As String
        Dim B16Asc As String
        Dim B15Asc As Integer
        ' Uses the same digit rule as SetPTTDelay, but after prefix &HED (237).
        B15Asc = Val(CommonWithPost.GetCYRETECSetting("DXP38PTToffDelay", "1"))
        B25ASC = "800" + Trim((CStr(B15Asc)))
        B8Asc = "&H" + Right$(B25ASC, 2)
        ' THIS IS TO SET transmit to receive DELAY
        B16Asc = "&HED"
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(B16Asc))) + "," + Str$(128) + "," + Str$(Asc(Chr(B8Asc)))
        SendCommand1((TmpStr))
    End Sub


    Sub SetRFGain()

        ' The setting index and the byte sent differ by one: 0 calls SetRFGainOff, which sends 1;
        ' 1 sends 2; and 2 sends 3. Each follows prefix &H6C (108), and other values send nothing.
        Select Case CInt(Val(CommonWithPost.GetCYRETECSetting("DXP38RFGain", "0")))
            Case 0
                SetRFGainOff()
                Hostform.mnuTNCRFGain0.Checked = True
                Hostform.mnuTNCRFGain1.Checked = False
                Hostform.mnuTNCRFGain2.Checked = False
            Case 1  'MID
                SetRFGainMid()
                Hostform.mnuTNCRFGain0.Checked = False
                Hostform.mnuTNCRFGain1.Checked = True
                Hostform.mnuTNCRFGain2.Checked = False

            Case 2  'HIGH
                SetRFGainHigh()
                Hostform.mnuTNCRFGain0.Checked = False
                Hostform.mnuTNCRFGain1.Checked = False
                Hostform.mnuTNCRFGain2.Checked = True
        End Select
    End Sub

    Sub SetRFGainHigh()
        Dim b28ASC As String = "8003"
        Dim b8Asc As String = "&H" + Right$(b28ASC, 2)
        ' THIS IS HIGH SET RF GAIN, Computer Control only 
        Dim b16Asc As String = "&H6C"
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b16Asc))) + "," + Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub SetRFGainMid()
        Dim b28ASC As String = "8002"
        Dim b8Asc As String = "&H" + Right$(b28ASC, 2)
        Dim b16Asc As String = "&H6C"
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b16Asc))) + "," + Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub SetRFGainOff()
        Dim b28ASC As String = "8001"
        Dim b8Asc As String = "&H" + Right$(b28ASC, 2)
        ' THIS IS LOW SET RF GAIN, Computer Control only  
        Dim b16Asc As String = "&H6C"
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b16Asc))) + "," + Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub SetRTTYMode()
        Dim B28ASC As String = "8085"
        Dim b8Asc As String = "&H" + Right$(B28ASC, 2)
        ' RTTY MODE , Computer Control only  
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub SetSquelchLevel()
        Dim B13Asc As String
        Dim B14Asc As String
        Dim B16Asc As String
        Dim B18Asc As Integer

        ' The default of 20 becomes "80020", so "&H20" sends byte 32 after prefix &HE8 (232); both
        ' If branches build the same text.
        B18Asc = Val(CommonWithPost.GetCYRETECSetting("DXP38SquelchLevel", "20"))
        If B18Asc = 0 Then
            B13Asc = "800" + Trim((CStr(B18Asc)))
        Else
            B13Asc = "800" + Trim((CStr(B18Asc)))
        End If
        B14Asc = "&H" + Right$(B13Asc, 2)

        B16Asc = "&HE8"

        TmpStr = Str$(128) + "," + Str$(Asc(Chr(B16Asc))) + "," + Str$(128) + "," + Str$(Asc(Chr(B14Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub SetToneFreqs()
        Dim B7ASC As String
        Dim B8Asc As String
        Dim B15Asc As String
        Dim B16Asc As String
        Dim B17Asc As String

        Dim B3KHz As Long     ' LENGTH MARK,& SPACE FREQ
        Dim B4KHz As Long
        Dim B5KHz As Long
        Dim B6KHz As Long
        Dim B8KHz As Long
        Dim B9KHz As Long

        ' Each frequency is split into a high and a low byte; the &HFF00 mask keeps only 16 bits,
        ' so anything above 65535 loses its upper part.
        B3KHz = Val(CommonWithPost.GetCYRETECSetting("DXP38MarkFreq", "2125"))
        B6KHz = Val(CommonWithPost.GetCYRETECSetting("DXP38SpaceFreq", "2295"))

        B4KHz = (B3KHz And &HFF00) \ 256
        B5KHz = B3KHz And &HFF
        B8KHz = (B6KHz And &HFF00) \ 256
        B9KHz = B6KHz And &HFF
        B7ASC = "&HEC"
        B8Asc = "&H" + Hex(B4KHz)
        B15Asc = "&H" + Hex(B5KHz)
        B16Asc = "&H" + Hex(B8KHz)
        B17Asc = "&H" + Hex(B9KHz)

        ' With the defaults, 2125 is &H084D and 2295 is &H08F7, giving " 128, 236, 128, 8, 128,
        ' 77, 128, 8, 128, 247": prefix &HEC, then mark high and low, then space high and low.
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(B7ASC))) + "," + Str$(128) + "," + Str$(Asc(Chr(B8Asc))) + "," + Str$(128) + "," + Str$(Asc(Chr(B15Asc))) + "," + Str$(128) + "," + Str$(Asc(Chr(B16Asc))) + "," + Str$(128) + "," + Str$(Asc(Chr(B17Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub SetToneSense()
        ' Setting 0 sends &H5B (91) and setting 1 sends &H4B (75), and the menu pair is ticked to
        ' match; other values send nothing.
        Select Case Val(CommonWithPost.GetCYRETECSetting("DXP38NorInvTones", "0"))
            Case 0
                SetToneSenseNormal()
                Hostform.mnuTNCTonesControl0.Checked = True
                Hostform.mnuTNCTonesControl1.Checked = False
            Case 1
                SetToneSenseReverse()
                Hostform.mnuTNCTonesControl0.Checked = False
                Hostform.mnuTNCTonesControl1.Checked = True
        End Select
    End Sub

    Sub SetToneSenseNormal()
        Dim B25ASC As String = "805B"
        Dim b8Asc As String = "&H" + Right$(B25ASC, 2)
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub SetToneSenseReverse()
        Dim B25ASC As String = "804B"
        Dim b8Asc As String = "&H" + Right$(B25ASC, 2)
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub SetTuningInd()

        ' The default of 1 sends &H4D (77) and hides Tuningind, while 0 sends &H5D (93) and shows
        ' it; Form_Resize runs on the host after each visibility change.
        Select Case Val(CommonWithPost.GetCYRETECSetting("DXP38TuningInd", "1"))
            Case 0
                SetTuningindOn()
                Hostform.mnuTNCTuningInd0.Checked = True
                Hostform.mnuTNCTuningInd1.Checked = False
                Hostform.Tuningind.Visible = True
                Hostform.Form_Resize()
            Case 1
                SetTuningindOff()
                Hostform.mnuTNCTuningInd0.Checked = False
                Hostform.mnuTNCTuningInd1.Checked = True
                Hostform.Tuningind.Visible = False
                Hostform.Form_Resize()
        End Select
    End Sub

    Sub SetTuningindOff()
        Dim b28ASC As String = "804D"
        Dim b8Asc As String = "&H" + Right$(b28ASC, 2)
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
    End Sub
    Sub SetTuningindOn()
        Dim b25Asc As String = ""
        b25Asc = "805D"
        Dim b8Asc As String = "&H" + Right$(b25Asc, 2)
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(b8Asc)))
        SendCommand1((TmpStr))
    End Sub

    Sub SetUSOS()
        Dim B25ASC As String = ""
        Dim B8Asc As String
        ' 0 sends &HD3 (211) and 1 sends &HC3 (195); other values leave B25ASC empty, as in
        ' SetBaudRate.
        Select Case Val(CommonWithPost.GetCYRETECSetting("DXP38USOS", "0"))
            Case 0
                B25ASC = "80" + "D3"
            Case 1
                B25ASC = "80" + "C3"
        End Select
        B8Asc = "&H" + Right$(B25ASC, 2)
        TmpStr = Str$(128) + "," + Str$(Asc(Chr(B8Asc)))
        SendCommand1((TmpStr))
    End Sub

End Class
End Namespace
