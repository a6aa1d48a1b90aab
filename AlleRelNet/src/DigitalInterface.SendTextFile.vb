' Sends serial command bytes and text files out through one of two digital-mode interfaces, and
' also fills the form's control arrays, switches AFC and places the engine windows. Each send
' routes on MyInterfacenr (1 or 2) to either DigitalPort and PSKEngine1 or DigitalPort2 and
' PSKEngine2. It also routes on InterfaceType to the MMVARI engine, MMTTY, Fldigi, or a direct
' write of each character to the serial port. SendTextfile reads a file one line at a time, turns
' {TX} and {RX} markers into transmitter on and off calls and strips them from the text. It then
' finishes with an implied {RX} so the transmitter is switched off. It sets the form's SendingFile
' flag and reads EscapePressed, state the rest of the form also uses.
Imports System.IO
Imports System.Text
Imports AlleRelCommon


Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Turns a comma-separated list of decimal byte values into a byte array and writes it in one
    ''' Output assignment to the port picked by MyInterfacenr. Only lists of exactly 2, 4 or 10
    ''' values are sent; any other count, or a MyInterfacenr other than 1 or 2, sends nothing. For
    ''' example "12,34" becomes the two bytes 12 and 34. A value that CByte cannot convert, such as
    ''' "300" or "x", throws before anything is written.
    ''' </summary>
    Public Sub SendCommand1(ByRef CmdStr As String)

        'Loads serial port cmd for Tuning . Adapted from original SendCommand.

        Dim Cmdbytes() As Byte
        Dim singleByte() As Byte
        Dim Fullbytes() As Byte
        Dim Cmdparts() As String
        Dim CmdNum As Integer
        Dim CmdParam As String = ""

        ' Split keeps empty fields, so "1,,2" gives three parts and falls into no case, while
        ' "1,2," gives three parts as well.
        Cmdparts = Split(CmdStr, ",")
        CmdNum = Cmdparts.Length

        Select Case CmdNum

            Case 2  'M2

                ReDim Cmdbytes(1)
                Cmdbytes(0) = CByte(Cmdparts(0))
                Cmdbytes(1) = CByte(Cmdparts(1))
                Debug.Print(CmdStr)
                ' Only this two-byte case calls CW.sSleep(250) after the write; the 4- and 10-byte
                ' cases return straight after writing.
                Select Case MyInterfacenr

                    Case 1
                        ' The port object is Nothing until a port has been set up, so the write is
                        ' skipped rather than throwing, but the sleep still runs.
                        If DigitalMMTYIo.DigitalPort Is Nothing = False Then
                            DigitalMMTYIo.DigitalPort.CYRETECCommPort.Output = Cmdbytes
                        End If
                        CW.sSleep(250)

                    Case 2

                        If DigitalMMTYIo.DigitalPort2 Is Nothing = False Then
                            DigitalMMTYIo.DigitalPort2.CYRETECCommPort.Output = Cmdbytes
                        End If
                        CW.sSleep(250)

                End Select

            ' Four-value form: same conversion as the two-value case, sent to the same port
            ' selection.
            Case 4  'M4

                ReDim Fullbytes(3)
                Fullbytes(0) = CByte(Cmdparts(0))
                Fullbytes(1) = CByte(Cmdparts(1))
                Fullbytes(2) = CByte(Cmdparts(2))
                Fullbytes(3) = CByte(Cmdparts(3))

                Select Case MyInterfacenr
                    Case 1
                        If DigitalMMTYIo.DigitalPort Is Nothing = False Then
                            DigitalMMTYIo.DigitalPort.CYRETECCommPort.Output = Fullbytes
                        End If
                    Case 2
                        If DigitalMMTYIo.DigitalPort2 Is Nothing = False Then
                            DigitalMMTYIo.DigitalPort2.CYRETECCommPort.Output = Fullbytes
                        End If

                End Select

            ' Ten-value form: each of the ten parts is converted in order, so a bad value anywhere
            ' stops the send before the Output assignment.
            Case 10

                ReDim Fullbytes(9)
                Fullbytes(0) = CByte(Cmdparts(0))
                Fullbytes(1) = CByte(Cmdparts(1))
                Fullbytes(2) = CByte(Cmdparts(2))
                Fullbytes(3) = CByte(Cmdparts(3))
                Fullbytes(4) = CByte(Cmdparts(4))
                Fullbytes(5) = CByte(Cmdparts(5))
                Fullbytes(6) = CByte(Cmdparts(6))
                Fullbytes(7) = CByte(Cmdparts(7))
                Fullbytes(8) = CByte(Cmdparts(8))
                Fullbytes(9) = CByte(Cmdparts(9))
                Select Case MyInterfacenr
                    Case 1
                        If DigitalMMTYIo.DigitalPort Is Nothing = False Then
                            DigitalMMTYIo.DigitalPort.CYRETECCommPort.Output = Fullbytes
                        End If
                    Case 2
                        If DigitalMMTYIo.DigitalPort2 Is Nothing = False Then
                            DigitalMMTYIo.DigitalPort2.CYRETECCommPort.Output = Fullbytes
                        End If

                End Select

        End Select

    End Sub

    ''' <summary>
    ''' Builds the same four-byte frame on every call and writes it as one Output assignment to the
    ''' port chosen by MyInterfacenr.
    ''' </summary>
    Public Sub SendCommand(ByVal CmdStr As String, ByVal substr As String)

        ' return current transmit freq of rig 0xB

        Dim Cmdbytes() As Byte
        Dim Cmdparts() As String
        Dim CmdNum As Integer
        Dim CmdParam As String = ""


        ReDim Cmdbytes(3)
        Cmdbytes(0) = CByte(&H80)
        Cmdbytes(1) = CByte(&HEB)
        Cmdbytes(2) = CByte(&H80)
        Cmdbytes(3) = CByte(&H0)

        ' An unopened port makes the method return without writing; a MyInterfacenr other than 1
        ' or 2 writes nothing.
        Select Case MyInterfacenr

            Case 1
                If DigitalMMTYIo.DigitalPort Is Nothing = True Then
                    Exit Sub
                End If
                DigitalMMTYIo.DigitalPort.CYRETECCommPort.Output = Cmdbytes

            Case 2
                If DigitalMMTYIo.DigitalPort2 Is Nothing = True Then
                    Exit Sub
                End If
                DigitalMMTYIo.DigitalPort2.CYRETECCommPort.Output = Cmdbytes

        End Select

    End Sub

    ''' <summary>
    ''' Each nonblank line is trimmed, given a trailing CR, and handed to the engine named by
    ''' InterfaceType, so the engine sees the file line by line with one CR per line. A {TX} on a
    ''' line starts the transmitter before that line's text is sent, and a {RX} stops it after the
    ''' text is sent. Blank lines are skipped without sending anything.
    ''' </summary>
    Private Sub SendTextfile(ByVal FileName As String)

        'Reads the text out of the Textfile and sends it to the digital mode
        'program. Code can deal with Mode TX and RX commands imebedded in the
        'text with the markers {TX} and {RX}. The {TX} when directluy followed by
        ' the string to transmit but afterwards the word can be any
        'comnination of upper and lower case letters. So {Tx} {tX} and {tx}
        ' are all acceptable. {RX} must always be in upper case.
        '
        ' This code also deals with the fact that there must be caracter
        ' transmited to initialize the TX in the digital mode program. So
        'The first character is always sent to get the transmitter started
        ' and then the rest of the string is fed in after the {Tx}
        '
        ' The code has no foreknowlesge of the legths of the text strings.
        ' The length of the text will vay from short strings to several
        ' screens worth. By Reading the file line by line I am limiting
        'The memory usage. Otherwise if I read in the whole texst at once
        'I coud be using a huge amount of memory because if has to read
        'in the entire file at once and then store it. By doing it this
        'way only one line of the file is ecextually held in memory at
        'any one time.

        Dim TXChar As String
        Dim TXString As String
        Dim RXFlag As Integer
        Dim MarkTX As String
        Dim NewTX As Integer
        Dim strChart() As Byte

        ' FileShare.ReadWrite lets the file be opened even while another program holds it open for
        ' writing; FileMode.Open throws if the file does not exist.
        Using fs As FileStream = New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Using sr As StreamReader = New StreamReader(fs)

                MarkTX = "{TX}"
                NewTX = 0
                ' ReadLine returns Nothing at end of file, which is what ends the loop below; an
                ' empty file skips straight to the closing {RX} handling.
                Dim I As String = sr.ReadLine()


                While Not I Is Nothing

                    ' Set on every line while the file is being sent.
                    SendingFile = True
                    ' Trimming drops leading and trailing spaces and tabs, so a line of only
                    ' whitespace counts as blank and is not sent.
                    I = I.Trim

                    If I.Length > 0 Then
                        TXString = I 'Add CR to the end of the string

                        ' NewTX counts the nonblank lines, so only the first one can get a leading
                        ' {TX}; it does unless it contains both "{TX}" and "tx". Every line,
                        ' including the first, gets a trailing CR, e.g. "CQ CQ" as the first line
                        ' becomes "{TX}CQ CQ" plus CR.
                        If NewTX < 1 AndAlso (InStr(TXString, "{TX}") = 0 Or InStr(TXString, "tx") = 0) Then
                            TXString = MarkTX + TXString + vbCr
                            NewTX = NewTX + 1
                        Else
                            TXString = TXString + vbCr
                            NewTX = NewTX + 1
                        End If


                        ' The marker handling is repeated per engine because each one starts,
                        ' feeds and stops the transmitter through a different call.
                        Select Case InterfaceType
                            Case "MMVARI"

                                ' MMVARI keys the rig through Station.SetXmit and then presses the
                                ' engine's TX button for the selected interface before the text
                                ' goes out.
                                If InStr(TXString, "{TX}") > 0 Or InStr(TXString, "{tx}") Then
                                    Station.SetXmit(True, "")
                                    Select Case MyInterfacenr
                                        Case 1
                                            DigitalMMTYIo.PSKEngine1.cmbTX_Click("", True)
                                        Case 2
                                            DigitalMMTYIo.PSKEngine2.cmbTX_Click("", True)
                                    End Select
                                End If

                                ' Markers are removed before sending so none of the engines ever
                                ' receives the literal {TX}, {tx} or {RX} text.
                                TXString = Replace(TXString, "{TX}", "")
                                TXString = Replace(TXString, "{tx}", "")

                                ' RXFlag is only set here and cleared right after the stop call,
                                ' so it carries the {RX} request from this line to the stop step
                                ' below.
                                If InStr(TXString, "{RX}") > 0 Then
                                    RXFlag = 1
                                End If
                                TXString = Replace(TXString, "{RX}", "")


                                ' The text goes to the engine first and StopTX comes after, so
                                ' text on the same line as {RX} is still queued before the engine
                                ' is told to stop.
                                Select Case MyInterfacenr
                                    Case 1
                                        DigitalMMTYIo.PSKEngine1.SendTXString(TXString)
                                        If RXFlag = 1 Then
                                            DigitalMMTYIo.PSKEngine1.StopTX()
                                            RXFlag = 0
                                        End If
                                    Case 2
                                        DigitalMMTYIo.PSKEngine2.SendTXString(TXString)
                                        If RXFlag = 1 Then
                                            DigitalMMTYIo.PSKEngine2.StopTX()
                                            RXFlag = 0
                                        End If
                                End Select

                            ' MMTTY switches on only for an upper-case {TX}; a {tx} is stripped
                            ' but does not call XmitOn.
                            Case "MMTTY"

                                If InStr(TXString, "{TX}") > 0 Then
                                    XmitOn("")
                                End If
                                TXString = Replace(TXString, "{TX}", "")
                                TXString = Replace(TXString, "{tx}", "")

                                If InStr(TXString, "{RX}") > 0 Then
                                    RXFlag = 1
                                End If
                                TXString = Replace(TXString, "{RX}", "")
                                ' The whole line, with its CR, is passed in one call to XMMR.
                                XMMR.SendString((TXString))

                                If RXFlag = 1 Then
                                    XmitOff()
                                    RXFlag = 0
                                End If

                            Case "Fldigi"
                                ' With no Fldigi connection the line is dropped without any
                                ' transmitter change.
                                If Fldigi1 Is Nothing Then
                                    'Do Nothing

                                Else
                                    If InStr(TXString, "{TX}") > 0 Then
                                        XmitOn("")
                                    End If
                                    TXString = Replace(TXString, "{TX}", "")
                                    TXString = Replace(TXString, "{tx}", "")

                                    If InStr(TXString, "{RX}") > 0 Then
                                        RXFlag = 1
                                    End If
                                    TXString = Replace(TXString, "{RX}", "")

                                    ' CRLF is replaced before a lone CR so a CRLF pair becomes one
                                    ' LF rather than two.
                                    TXString = Replace(TXString, vbCrLf, Chr(10))  ' Fldigi wants a linefeed only
                                    TXString = Replace(TXString, vbCr, Chr(10))
                                    Fldigi1.sAddStringtoTXBuffer((TXString))

                                    ' Polls Fldigi and pumps window messages until its status is
                                    ' no longer "tx", so the next line is not read until Fldigi
                                    ' leaves transmit and the form stays responsive meanwhile.
                                    While (Fldigi1.sGetTRXStatus() = "tx")
                                        Application.DoEvents()
                                    End While

                                    If RXFlag = 1 Then
                                        XmitOff()
                                        RXFlag = 0
                                    End If
                                End If

                            ' These interfaces first clear the station transmit state, then XmitOn
                            ' if the line has either case of {TX}, then write the text straight to
                            ' the serial port.
                            Case "Other", "TinyFSK", "nanoIO", "Winkey", "Mortty2R"
                                Station.SetXmit(False, "")
                                If InStr(TXString, "{TX}") > 0 Or InStr(TXString, "{tx}") > 0 Then
                                    XmitOn("")
                                End If
                                TXString = Replace(TXString, "{TX}", "")
                                TXString = Replace(TXString, "{tx}", "")

                                If InStr(TXString, "{RX}") > 0 Then
                                    RXFlag = 1
                                End If
                                TXString = Replace(TXString, "{RX}", "")

                                Select Case MyInterfacenr
                                    Case 1
                                        ' Sends one character per Output assignment; for "AB" plus
                                        ' CR this is three writes, A, B and then CR.
                                        While Len(TXString) > 0
                                            TXChar = Strings.Left(TXString, 1)
                                            If Not DigitalMMTYIo.DigitalPort Is Nothing Then
                                                DigitalMMTYIo.DigitalPort.CYRETECCommPort.Output = TXChar
                                            End If
                                            ' Right with length minus one drops the first
                                            ' character, so the loop shortens the string by one
                                            ' each pass and ends when it is empty.
                                            TXString = Strings.Right(TXString, Len(TXString) - 1)

                                        End While
                                    Case 2
                                        While Len(TXString) > 0
                                            TXChar = Strings.Left(TXString, 1)
                                            If Not DigitalMMTYIo.DigitalPort2 Is Nothing Then
                                                DigitalMMTYIo.DigitalPort2.CYRETECCommPort.Output = TXChar
                                            End If
                                            TXString = Strings.Right(TXString, Len(TXString) - 1)
                                        End While
                                End Select

                                ' Besides XmitOff, the DigitalMMTYIo.xmit flag is cleared so that
                                ' object also shows the transmitter as off.
                                If RXFlag = 1 Then
                                    XmitOff()
                                    DigitalMMTYIo.xmit = False
                                    RXFlag = 0
                                End If

                            ' Same flow as the serial interfaces above, but each character is
                            ' written as bytes rather than as a string.
                            Case "Dxp38"
                                Station.SetXmit(False, "")
                                If InStr(TXString, "{TX}") > 0 Or InStr(TXString, "{tx}") > 0 Then
                                    XmitOn("")
                                End If
                                TXString = Replace(TXString, "{TX}", "")
                                TXString = Replace(TXString, "{tx}", "")

                                If InStr(TXString, "{RX}") > 0 Then
                                    RXFlag = 1
                                End If
                                TXString = Replace(TXString, "{RX}", "")

                                Select Case MyInterfacenr
                                    Case 1
                                        While Len(TXString) > 0
                                            TXChar = Strings.Left(TXString, 1)
                                            ' Encoding.ASCII turns any character outside 0 to 127
                                            ' into a question mark, so only plain ASCII text
                                            ' reaches the port unchanged.
                                            strChart = Encoding.ASCII.GetBytes(TXChar)

                                            If Not DigitalMMTYIo.DigitalPort Is Nothing Then
                                                DigitalMMTYIo.DigitalPort.CYRETECCommPort.Output = strChart
                                            End If
                                            TXString = Strings.Right(TXString, Len(TXString) - 1)

                                        End While
                                    Case 2
                                        While Len(TXString) > 0
                                            TXChar = Strings.Left(TXString, 1)
                                            strChart = Encoding.ASCII.GetBytes(TXChar)

                                            If Not DigitalMMTYIo.DigitalPort2 Is Nothing Then
                                                DigitalMMTYIo.DigitalPort2.CYRETECCommPort.Output = strChart
                                            End If
                                            TXString = Strings.Right(TXString, Len(TXString) - 1)
                                        End While
                                End Select

                                If RXFlag = 1 Then
                                    XmitOff()
                                    DigitalMMTYIo.xmit = False
                                    RXFlag = 0
                                End If

                        End Select
                    End If
                    ' Pumping messages between lines lets the form process the Escape key and
                    ' repaint while a long file is sent.
                    Application.DoEvents()
                    ' Escape ends the loop early, but the closing {RX} block below still runs so
                    ' the transmitter is switched off after an abort.
                    If EscapePressed = True Then

                        Exit While

                    End If

                    I = sr.ReadLine()
                    Application.DoEvents()


                End While

                'Make sure the transmitter is turned off
                'In case the user forgot to turn it off in the text.
                '
                TXString = "{RX}"
                ' TXString is set to "{RX}", so RXFlag is set in each branch and the stripped text
                ' is empty; the sends below carry no characters and only the stop actions take
                ' effect.
                Select Case InterfaceType

                    Case "MMVARI"

                        ' The empty string still goes to SendTXString before StopTX, matching the
                        ' per-line order above.
                        If InStr(TXString, "{RX}") > 0 Then
                            RXFlag = 1
                        End If
                        TXString = Replace(TXString, "{RX}", "")

                        Select Case MyInterfacenr
                            Case 1
                                DigitalMMTYIo.PSKEngine1.SendTXString(TXString)

                                If RXFlag = 1 Then
                                    DigitalMMTYIo.PSKEngine1.StopTX()
                                    RXFlag = 0
                                End If
                            Case 2
                                DigitalMMTYIo.PSKEngine2.SendTXString(TXString)

                                If RXFlag = 1 Then
                                    DigitalMMTYIo.PSKEngine2.StopTX()
                                    RXFlag = 0
                                End If
                        End Select

                    Case "MMTTY"

                        If InStr(TXString, "{RX}") > 0 Then
                            RXFlag = 1
                        End If
                        TXString = Replace(TXString, "{RX}", "")
                        ' Sends an empty string, then XmitOff below turns the transmitter off.
                        XMMR.SendString((TXString))

                        If RXFlag = 1 Then
                            XmitOff()
                            RXFlag = 0
                        End If

                    Case "Fldigi"
                        ' Exit Sub here still closes the reader and file, since leaving a Using
                        ' block disposes its object.
                        If Fldigi1 Is Nothing Then
                            'Do Nothing
                            Exit Sub
                        End If
                        If InStr(TXString, "{RX}") > 0 Then
                            RXFlag = 1
                        End If
                        TXString = Replace(TXString, "{RX}", "")

                        TXString = Replace(TXString, vbCrLf, Chr(10))  ' Fldigi wants a linefeed only
                        TXString = Replace(TXString, vbCr, Chr(10))
                        Fldigi1.sAddStringtoTXBuffer((TXString))

                        ' An empty string is queued, then the same wait for Fldigi to leave "tx"
                        ' runs before XmitOff.
                        While (Fldigi1.sGetTRXStatus() = "tx")
                            Application.DoEvents()
                        End While

                        If RXFlag = 1 Then
                            XmitOff()
                            RXFlag = 0
                        End If

                    ' The character loops below do not run because the string is empty, so this
                    ' branch amounts to clearing the station transmit state, XmitOff and clearing
                    ' xmit.
                    Case "Other", "TinyFSK", "nanoIO", "Winkey", "Mortty2R"
                        Station.SetXmit(False, "")
                        If InStr(TXString, "{RX}") > 0 Then
                            RXFlag = 1
                        End If
                        TXString = Replace(TXString, "{RX}", "")

                        Select Case MyInterfacenr
                            Case 1
                                While Len(TXString) > 0
                                    TXChar = Strings.Left(TXString, 1)
                                    If Not DigitalMMTYIo.DigitalPort Is Nothing Then
                                        DigitalMMTYIo.DigitalPort.CYRETECCommPort.Output = TXChar
                                    End If
                                    TXString = Strings.Right(TXString, Len(TXString) - 1)

                                End While
                            Case 2
                                While Len(TXString) > 0
                                    TXChar = Strings.Left(TXString, 1)
                                    If Not DigitalMMTYIo.DigitalPort2 Is Nothing Then
                                        DigitalMMTYIo.DigitalPort2.CYRETECCommPort.Output = TXChar
                                    End If
                                    TXString = Strings.Right(TXString, Len(TXString) - 1)
                                End While
                        End Select

                        If RXFlag = 1 Then
                            XmitOff()
                            DigitalMMTYIo.xmit = False
                            RXFlag = 0
                        End If

                    ' As with the serial branch above, only the station reset, XmitOff and the
                    ' xmit flag take effect for the empty string.
                    Case "Dxp38"
                        Station.SetXmit(False, "")
                        If InStr(TXString, "{RX}") > 0 Then
                            RXFlag = 1
                        End If
                        TXString = Replace(TXString, "{RX}", "")

                        Select Case MyInterfacenr
                            Case 1
                                While Len(TXString) > 0
                                    TXChar = Strings.Left(TXString, 1)
                                    strChart = Encoding.ASCII.GetBytes(TXChar)

                                    If Not DigitalMMTYIo.DigitalPort Is Nothing Then
                                        DigitalMMTYIo.DigitalPort.CYRETECCommPort.Output = strChart
                                    End If
                                    TXString = Strings.Right(TXString, Len(TXString) - 1)

                                End While
                            Case 2
                                While Len(TXString) > 0
                                    TXChar = Strings.Left(TXString, 1)
                                    strChart = Encoding.ASCII.GetBytes(TXChar)

                                    If Not DigitalMMTYIo.DigitalPort2 Is Nothing Then
                                        DigitalMMTYIo.DigitalPort2.CYRETECCommPort.Output = strChart
                                    End If
                                    TXString = Strings.Right(TXString, Len(TXString) - 1)
                                End While
                        End Select

                        If RXFlag = 1 Then
                            XmitOff()
                            DigitalMMTYIo.xmit = False
                            RXFlag = 0
                        End If
                End Select

            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Copies the individually named designer controls into indexed arrays so other code can reach
    ''' them by number, such as Macro(5) for Macro5. Macro covers indices 0 through 26, rtfRX
    ''' indices 0 through 4 and 6, and Channelpause indices 0 through 4. This must run before any
    ''' code indexes these arrays.
    ''' </summary>
    Private Sub SetControlArray()

        Macro(0) = Macro0
        Macro(1) = Macro1
        Macro(2) = Macro2
        Macro(3) = Macro3
        Macro(4) = Macro4
        Macro(5) = Macro5
        Macro(6) = Macro6
        Macro(7) = Macro7
        Macro(8) = Macro8
        Macro(9) = Macro9
        Macro(10) = Macro10
        Macro(11) = Macro11
        Macro(12) = Macro12
        Macro(13) = Macro13
        Macro(14) = Macro14
        Macro(15) = Macro15
        Macro(16) = Macro16
        Macro(17) = Macro17
        Macro(18) = Macro18
        Macro(19) = Macro19
        Macro(20) = Macro20
        Macro(21) = Macro21
        Macro(22) = Macro22
        Macro(23) = Macro23
        Macro(24) = Macro24
        Macro(25) = Macro25
        Macro(26) = Macro26


        rtfRX(0) = rtfRX0
        rtfRX(1) = rtfRX1
        rtfRX(2) = rtfRX2
        rtfRX(3) = rtfRX3
        rtfRX(4) = rtfRX4
        rtfRX(6) = rtfRX6

        Channelpause(0) = Channelpause0
        Channelpause(1) = Channelpause1
        Channelpause(2) = Channelpause2
        Channelpause(3) = Channelpause3
        Channelpause(4) = Channelpause4


    End Sub

    ''' <summary>
    ''' Index 0 turns AFC on and Index 1 turns it off; any other value does nothing. MMTTY and
    ''' Fldigi share one on/off pair of calls, while MMVARI goes to the engine for the current
    ''' interface number.
    ''' </summary>
    Public Sub SetAFCStatus(ByVal Index As Integer)

        Select Case Index

            Case 0 'AFC On
                Select Case InterfaceType
                    Case "MMTTY", "Fldigi"
                        TurnMTYAFCOn()
                    Case "MMVARI"
                        Select Case MyInterfacenr
                            Case 1
                                DigitalMMTYIo.PSKEngine1.AFCon()
                            Case 2
                                DigitalMMTYIo.PSKEngine2.AFCon()
                        End Select

                End Select

            Case 1 'AFC Off
                Select Case InterfaceType
                    Case "MMTTY", "Fldigi"
                        TurnMTYAFCOff()
                    Case "MMVARI"
                        ' For MMVARI the off case calls PSKEngine.AFCoff before the call on the
                        ' engine for the selected interface.
                        PSKEngine.AFCoff()
                        Select Case MyInterfacenr
                            Case 1
                                DigitalMMTYIo.PSKEngine1.AFCoff()
                            Case 2
                                DigitalMMTYIo.PSKEngine2.AFCoff()
                        End Select

                End Select
        End Select

    End Sub

    ''' <summary>
    ''' Moves and sizes the Fldigi or MMTTY window to the given position and size and shows it; any
    ''' other engine name is ignored. The long values are passed to SetWindowPos as given.
    ''' </summary>
    Public Sub SetEngineWindowLocations(ByVal Engine As String, ByVal LeftVal As Long, ByVal TopVal As Long, ByVal WidthVal As Long, ByVal HeightVal As Long)

        Select Case Engine

            Case "Fldigi"
                ' Both engines use the same insert-after value of -2 and the SWP_SHOWWINDOW flag;
                ' only the window handle differs.
                SafeNativeMethods.SetWindowPos(FldigiHwnd, New IntPtr(-2), LeftVal, TopVal, WidthVal, HeightVal, SWP_SHOWWINDOW)

            Case "MMTTY"
                SafeNativeMethods.SetWindowPos(MMTTY1hWnd, New IntPtr(-2), LeftVal, TopVal, WidthVal, HeightVal, SWP_SHOWWINDOW)

            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Changes only the window's stacking, not its place or size: it reads the current rectangle
    ''' and passes it straight back. Width and height come from the rectangle's edges, so Left 100
    ''' and Right 700 give a width of 600.
    ''' </summary>
    Private Sub SetFldigiTop(ByVal State As Boolean)

        ' This makes the Fldigi window float on top of everyting else.
        ' You need to click on the window to put it in the backgound.


        Dim FldigiR As New SafeNativeMethods.RECT

        ' FldigiR is filled from the live window so the SetWindowPos calls below reuse its current
        ' position and size.
        SafeNativeMethods.GetWindowRect(FldigiHwnd, FldigiR)

        Select Case State

            Case True

                ' True passes -1 as the insert-after handle, the value that makes the window float
                ' as described above.
                SafeNativeMethods.SetWindowPos(FldigiHwnd, New IntPtr(-1),
                             FldigiR.Left, FldigiR.Top, FldigiR.Right -
                              FldigiR.Left, FldigiR.Bottom - FldigiR.Top, 67)
            Case Else  'Explictly False

                ' Any other state passes -2, the same value SetEngineWindowLocations uses, with
                ' the same rectangle and flags as the True case.
                SafeNativeMethods.SetWindowPos(FldigiHwnd, New IntPtr(-2),
                         FldigiR.Left, FldigiR.Top, FldigiR.Right -
                         FldigiR.Left, FldigiR.Bottom - FldigiR.Top, 67)
        End Select

    End Sub

End Class
End Namespace
