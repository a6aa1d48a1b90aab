' Stands in for a serial port object. Each configuration setter stores its value locally and
' forwards it by name through CWIFInt.SendXMLPortString, addressed by PortNumber, while getters
' only read the local copy. Incoming data is appended by whoever sets InpByte or InpString, and
' reading either one consumes what it returns, with InputLen deciding how many bytes one read of
' InpByte takes. Output puts the two-digit ComPortNum in front of the outgoing data and passes it
' to SendRadioData. Pulse events from the object given to the CWIFInt setter refresh LastPulse.
Namespace AlleRel.Net
Friend Class CYRETECComm

    Event OnComm(ByRef Index As Short)
    Private WithEvents mvarCWIFInt As CWIFInterfaceClass
    Private mvarComPortNum As Short
    Private mvarPortNumber As Short
    Private mvarPortOpen As Boolean
    Private mvarRTSEnable As Boolean
    Private mvarDTREnable As Boolean
    Private mvarCTSHolding As Boolean
    Private mvarSettings As String
    Private mvarIndex As Short
    Private mvarHandshaking As Short
    Private mvarInputLen As Short
    Private mvarRThreshold As Short
    Private mvarInputMode As Short
    ''' <summary>
    ''' Holds text appended through the InpString setter until the next read of InpString takes it.
    ''' </summary>
    Private mvarInpString As String = ""
    Private mvarInpByte As Byte() = New Byte() {}
    Private mvarLastPulse As Date
    Private mvarInBufferCount As Short
    ''' <summary>
    ''' Kept as an Object that starts as True; the IsSendingViaDTR getter converts it to Boolean
    ''' when returning it.
    ''' </summary>
    Private mvarIsSendingViaDTR As Object = True
    Public Property DSRHolding As Boolean = False
    Public Property OutBufferCount As Integer = 0

    Public Property InpString() As String
        Get
            ' The read hands back everything gathered so far and then empties the store, so each
            ' piece of text is delivered only once.
            InpString = mvarInpString
            mvarInpString = ""
        End Get
        Set(value As String)
            mvarInpString &= Value
        End Set
    End Property

    ''' <summary>
    ''' A read removes the bytes it returns from the front of the buffer and updates InBufferCount
    ''' to match. How many bytes it takes depends on InputLen.
    ''' </summary>
    Public Property InpByte() As Byte()
        Get
            Dim Holder As Byte()
            Dim TempBuff() As Byte
            TempBuff = New Byte() {}
            Select Case InputLen
                ' With InputLen 0, the read takes the whole buffer, which may be empty.
                Case 0
                    Holder = mvarInpByte
                    InBufferCount = 0
                    mvarInpByte = New Byte() {}
                    TempBuff = Holder
                ' With InputLen 1, the read takes the first byte and keeps the rest. On an empty
                ' buffer it returns an empty array and leaves the count unchanged.
                Case 1
                    If mvarInpByte.Length > 0 Then
                        ReDim TempBuff(0)
                        TempBuff(0) = mvarInpByte(0)
                        ReDim Holder(mvarInpByte.Length - 2)
                        Array.Copy(mvarInpByte, 1, Holder, 0, mvarInpByte.Length - 1)
                        mvarInpByte = Holder
                        InBufferCount = CShort(Math.Min(mvarInpByte.Length, Short.MaxValue))
                    End If
                Case Else
                    ' When fewer than InputLen bytes are waiting, the read returns an empty array
                    ' and leaves the buffer untouched, so a later read can take them once enough
                    ' have arrived.
                    If mvarInpByte.Length < InputLen Then
                        TempBuff = TempBuff
                    Else
                        If mvarInpByte.Length = InputLen Then
                            Holder = mvarInpByte
                            InBufferCount = 0
                            mvarInpByte = New Byte() {}
                            TempBuff = Holder
                        Else
                            ' When more bytes are waiting than InputLen, the read takes the first
                            ' InputLen and keeps the rest. For example, with 10 bytes buffered and
                            ' InputLen 4, it returns bytes 0 to 3, keeps the other 6 and sets
                            ' InBufferCount to 6.
                            ReDim TempBuff(InputLen - 1)
                            Array.Copy(mvarInpByte, TempBuff, InputLen)
                            ReDim Holder(mvarInpByte.Length - InputLen - 1)
                            Array.Copy(mvarInpByte, InputLen, Holder, 0, mvarInpByte.Length - InputLen)
                            mvarInpByte = Holder
                            InBufferCount = CShort(Math.Min(mvarInpByte.Length, Short.MaxValue))
                        End If
                    End If
            End Select
            Return TempBuff
        End Get
        Set(value As Byte())
            Dim c() As Byte
            Dim b() As Byte
            Try
                ' Sizes the new array to the old length plus the incoming length; the old bytes go
                ' first, followed by the new ones.
                ReDim c((mvarInpByte.Length - 1) + value.Length)
                b = value
                mvarInpByte.CopyTo(c, 0)
                b.CopyTo(c, mvarInpByte.Length)
                mvarInpByte = c
                ' CShort throws OverflowException once the buffer passes 32767 bytes. By then
                ' mvarInpByte already holds the combined data. For example, 32760 buffered bytes
                ' plus 10 incoming makes 32770, which ends up in the handler below.
                InBufferCount = CShort(mvarInpByte.Length)
            Catch ox As OverflowException
                ' On the first overflow, a modal box is shown, the shared flag is cleared and the
                ' data is kept. On every later overflow, a status message is shown and the buffer
                ' is emptied.
                If AlleRelCommon.IsFirstTimeComportOverflow Then
                    AlleRelCommon.IsFirstTimeComportOverflow = False
                    MsgBox("Com port overflow. Future overflows will be shown in status bar. Com" & CType(ComPortNum, String), MsgBoxStyle.SystemModal + MsgBoxStyle.Exclamation, Nothing)
                Else
                    AlleRelCommon.ShowStatus("Com" & CType(ComPortNum, String) & " overflow. Length = " & mvarInpByte.Length & " bytes data flushed.", False, False, 1, False)
                    mvarInpByte = New Byte() {}
                End If
            Catch ex As Exception
                SharedCode.HandleError(ex, "", SharedCode.CHex(value), "")
            End Try
        End Set
    End Property

    Public Property CWIFInt As CWIFInterfaceClass
        Get
            CWIFInt = CW.CWPort
        End Get
        Set(value As CWIFInterfaceClass)
            ' The assigned value is kept for receiving pulse events. The getter always returns CW.CWPort.
            mvarCWIFInt = value
            Exit Property
        End Set
    End Property

    Public Property Handshaking() As Short
        Get
            Handshaking = mvarHandshaking
        End Get
        Set(value As Short)
            ' Like the other forwarding setters, this one stores the value before sending it, so
            ' the sent text comes from the value just stored.
            mvarHandshaking = value
            CWIFInt.SendXMLPortString(PortNumber, "Handshaking", "Value", CStr(Handshaking), "", "", "", "")
        End Set
    End Property

    Public Property LastPulse() As DateTime
        Get
            LastPulse = mvarLastPulse
        End Get
        Set(value As DateTime)
            mvarLastPulse = Value
        End Set
    End Property

    Public Property InputLen() As Short
        Get
            InputLen = mvarInputLen
        End Get
        Set(value As Short)
            mvarInputLen = value
            CWIFInt.SendXMLPortString(PortNumber, "InputLen", "Value", CStr(InputLen), "", "", "", "")
        End Set
    End Property

    Public Property RThreshold() As Short
        Get
            RThreshold = mvarRThreshold
        End Get
        Set(value As Short)
            mvarRThreshold = value
            CWIFInt.SendXMLPortString(PortNumber, "RThreshold", "Value", CStr(RThreshold), "", "", "", "")
        End Set
    End Property

    Public Property InBufferCount() As Short
        Get
            InBufferCount = mvarInBufferCount
        End Get
        Set(value As Short)
            mvarInBufferCount = value
        End Set
    End Property

    Public Property InputMode() As Short
        Get
            InputMode = mvarInputMode
        End Get
        Set(value As Short)
            mvarInputMode = value
            CWIFInt.SendXMLPortString(PortNumber, "InputMode", "Value", CStr(InputMode), "", "", "", "")
        End Set
    End Property

    Public Property ComPortNum() As Short
        Get
            ComPortNum = mvarComPortNum
        End Get
        Set(value As Short)
            mvarComPortNum = value
        End Set
    End Property

    Public Property PortNumber() As Short
        Get
            PortNumber = mvarPortNumber
        End Get
        Set(value As Short)
            mvarPortNumber = value
        End Set
    End Property

    Property PortOpen() As Boolean
        Get
            PortOpen = mvarPortOpen
        End Get
        Set(value As Boolean)
            mvarPortOpen = value
            CWIFInt.SendXMLPortString(PortNumber, "PortOpen", "Value", CStr(PortOpen), "", "", "", "")
            ' Only closing the port adds a CW.sSleep(100) pause, after the close has been sent.
            If Not mvarPortOpen Then
                CW.sSleep(100)
            End If
        End Set
    End Property

    Public Property CTSHolding() As Boolean
        Get
            CTSHolding = mvarCTSHolding
        End Get
        Set(value As Boolean)
            mvarCTSHolding = Value
        End Set
    End Property

    Public Property RTSEnable() As Boolean
        Get
            RTSEnable = mvarRTSEnable
        End Get
        Set(value As Boolean)
            mvarRTSEnable = value
            CWIFInt.SendXMLPortString(PortNumber, "RTSEnable", "Value", CStr(RTSEnable), "", "", "", "")
        End Set
    End Property

    Public Property DTREnable() As Boolean
        Get
            DTREnable = mvarDTREnable
        End Get
        Set(value As Boolean)
            mvarDTREnable = value
            CWIFInt.SendXMLPortString(PortNumber, "DTREnable", "Value", CStr(DTREnable), "", "", "", "")
        End Set
    End Property

    Public Property IsSendingViaDTR() As Boolean
        Get
            ' Converts the Object field to Boolean on every read.
            IsSendingViaDTR = mvarIsSendingViaDTR
        End Get
        Set(value As Boolean)
            mvarIsSendingViaDTR = value
            CWIFInt.SendXMLPortString(PortNumber, "IsSendingViaDTR", "Value", CStr(value), "", "", "", "")
        End Set
    End Property

    Public Property Settings() As String
        Get
            Settings = mvarSettings
        End Get
        Set(value As String)
            mvarSettings = value
            CWIFInt.SendXMLPortString(PortNumber, "Settings", "Value", mvarSettings, "", "", "", "")
        End Set
    End Property

    Public Property Index() As Short
        Get
            Index = mvarIndex
        End Get
        Set(value As Short)
            mvarIndex = value
        End Set
    End Property

    Public WriteOnly Property Output() As Object
        Set(value As Object)
            Dim b() As Byte
            Dim a() As Byte
            ' Chooses a branch by the value's runtime type name. Values that are neither String
            ' nor Byte() send nothing.
            Select Case TypeName(value)
                Case "String"
                    ' With ComPortNum 3 and the value "AB", the text becomes "03AB". Exactly
                    ' value.length + 2 characters are encoded, covering the whole prefixed string.
                    b = System.Text.ASCIIEncoding.ASCII.GetBytes(Format(Me.ComPortNum, "00") & value, 0, value.length + 2)
                    CWIFInt.SendRadioData(Format(Me.ComPortNum, "00") & value, b)
                Case "Byte()"
                    a = System.Text.ASCIIEncoding.ASCII.GetBytes(Format(Me.ComPortNum, "00"))
                    ' For byte data, the ASCII prefix bytes go in front of the value. The combined
                    ' array is sent both as raw bytes and decoded back into an ASCII string.
                    Dim c((a.Length + value.Length) - 1) As Byte
                    a.CopyTo(c, 0)
                    value.CopyTo(c, a.Length)
                    CWIFInt.SendRadioData(System.Text.ASCIIEncoding.ASCII.GetString(c), c)
            End Select
        End Set
    End Property

    Public Function CommEvent() As Short
        ' Returns the constant 2 whatever the port state.
        CommEvent = 2
    End Function

    Private Sub Class_Initialize_Renamed()
        ' Runs on construction, so CTSHolding starts as True; none of the other fields are set
        ' here.
        CTSHolding = True
    End Sub

    Public Sub New()

        Class_Initialize_Renamed()
    End Sub

    Private Sub mvarCWIFInt_Pulse() Handles mvarCWIFInt.Pulse
        ' Records the time of each Pulse event raised by the object given to the CWIFInt setter,
        ' using SharedCode.GMTNow.
        LastPulse = SharedCode.GMTNow()
    End Sub
End Class
End Namespace
