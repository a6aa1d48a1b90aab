Namespace AlleRel.Net
''' <summary>
''' Holds the saved settings of one port, keyed in the settings store by PortNumber, plus the comm
''' object that does the I/O. PortNumber 8 and below is treated as a COM port; higher numbers take
''' the parallel and footswitch paths.
''' </summary>
Class CYRETECPort
    'encapsulates a com port.  uses CYRETECPorts.VB
    'settings are exposed as properties.

    Private mvarCommPort As CYRETECComm
    Private mvarPortNumber As Short                     'Could be 1 to 8 or 11 to 18.  These are targe for new files.  We'll need to do conversions when reading old files
    Private mvarRadioType As Short                     '0 = not a radio port, constants define rigs
    Private mvarIsDigitalPort As Boolean
    Private mvarIsOtherPort As Boolean
    Private mvarAssociatedRadioNr As Short
    Private mvarPortSpeed As String
    Private mvarPortParity As String
    Private mvarPortDataBits As String
    Private mvarPortStopBits As String
    Private mvarRTSFunction As String
    Private mvarDTRFunction As String
    Private mvarIcomCode As Short
    Private mvarComPortNum As Short
    Private mvarPortAddress As UShort
    Private mvarCWSpeed As Short
    Private mvarPTTDelay As Short
    Private mvarIsPTTviaRadio As Boolean
    Private mvarIsPTTviaRadioDigital As Boolean
    Private mvarIsPTTviaRadioSsb As Boolean
    Private mvarIsPTTviaRadioCw As Boolean
    Private mvarIsDigitalAccPtt As Boolean
    Private mvarIsHdwAndSoftPtt As Boolean
    Private mvarIsRadioCodecDigiDisable As Boolean
    Private mvarIsWinKey As Boolean
    Private mvarIsDVK As Boolean
    Private mvarIsAllowExtInterrupts As Boolean
    Private mvarIsPortOpen As Boolean
    Private mvarRadioName As String             ' none, icom, xlat, hilt etc
    Private mvarFSFunction As String
    Private mvarIsMK2RPort As Boolean            'port that uses CYRETEC Logger protocol to talk to two radios
    Private mvarTwoRadioProtocol As String
    Private mvarAssociatedDigWndNr As Short
    Private mvarPollingRateOffset As Single     'used when polling the radio.  Time with transceive is less, so what transceive is on, and we need to poll, this value is used to 'spread out' polling requests
    Private mvarTCPAddress As String
    Private mvarTCPInitString As String

    Public Property CYRETECCommPort As CYRETECComm
        Get
            CYRETECCommPort = mvarCommPort
        End Get
        Set(ByVal Value As CYRETECComm)
            mvarCommPort = Value
        End Set
    End Property

    Public Property PortNumber As Short
        '1 - 8: COM1-8, if these are standard ports 
        '9 - 11 = LPT ports, these are different than real LPT ports
        '12 - 99 CYRETEC internal, used for footswitches that are a keyboard.
        Get
            PortNumber = mvarPortNumber
        End Get
        Set(ByVal Value As Short)
            mvarPortNumber = Value
        End Set
    End Property
    Public Property RadioType() As Short
        '0 = not a radio port, constants define rigs
        Get
            Return mvarRadioType
        End Get
        Set(ByVal value As Short)
            mvarRadioType = value
        End Set
    End Property
    Public Property IsDigitalPort() As Boolean
        Set(ByVal Value As Boolean)
            mvarIsDigitalPort = Value
        End Set
        Get
            IsDigitalPort = mvarIsDigitalPort
        End Get
    End Property

    Public Property IsWinKey() As Boolean
        Set(ByVal Value As Boolean)
            mvarIsWinKey = Value
        End Set
        Get
            IsWinKey = mvarIsWinKey
        End Get
    End Property
    Public Property IsDVK() As Boolean
        Set(ByVal Value As Boolean)
            mvarIsDVK = Value
        End Set
        Get
            Return mvarIsDVK
        End Get
    End Property

    Public Property IsMK2RPort() As Boolean
        Set(ByVal value As Boolean)
            mvarIsMK2RPort = value
        End Set
        Get
            Return mvarIsMK2RPort
        End Get
    End Property
    Public Property IsPortOpen As Boolean
        Set(ByVal value As Boolean)
            mvarIsPortOpen = value
        End Set
        Get
            Return mvarIsPortOpen
        End Get
    End Property

    Public Property IsAllowExtInterrupts() As Boolean
        Set(ByVal Value As Boolean)
            mvarIsAllowExtInterrupts = Value
        End Set
        Get
            IsAllowExtInterrupts = mvarIsAllowExtInterrupts
        End Get
    End Property

    Public Property IsOtherPort() As Boolean
        Set(ByVal Value As Boolean)
            mvarIsOtherPort = Value
        End Set
        Get
            IsOtherPort = mvarIsOtherPort
        End Get
    End Property
    Public Property IsPTTviaRadio() As Boolean
        Set(ByVal Value As Boolean)
            ' Boolean
            mvarIsPTTviaRadio = Value
        End Set
        Get
            IsPTTviaRadio = mvarIsPTTviaRadio
        End Get
    End Property

    Public Property IsPTTviaRadioDigital() As Boolean
        Set(ByVal Value As Boolean)
            ' Boolean
            mvarIsPTTviaRadioDigital = Value
        End Set
        Get
            IsPTTviaRadioDigital = mvarIsPTTviaRadioDigital
        End Get
    End Property

    Public Property IsPTTviaRadioSsb() As Boolean
        Set(ByVal Value As Boolean)
            ' Boolean
            mvarIsPTTviaRadioSsb = Value
        End Set
        Get
            IsPTTviaRadioSsb = mvarIsPTTviaRadioSsb
        End Get
    End Property

    Public Property IsPTTviaRadioCw() As Boolean
        Set(ByVal Value As Boolean)
            ' Boolean
            mvarIsPTTviaRadioCw = Value
        End Set
        Get
            IsPTTviaRadioCw = mvarIsPTTviaRadioCw
        End Get
    End Property

    Public Property IsDigitalAccPtt() As Boolean
        Set(ByVal Value As Boolean)
            ' Boolean
            mvarIsDigitalAccPtt = Value
        End Set
        Get
            IsDigitalAccPtt = mvarIsDigitalAccPtt
        End Get
    End Property
    Public Property IsHdwAndSoftPtt() As Boolean
        Set(ByVal Value As Boolean)
            ' Boolean
            mvarIsHdwAndSoftPtt = Value
        End Set
        Get
            IsHdwAndSoftPtt = mvarIsHdwAndSoftPtt
        End Get
    End Property

    Public Property IsRadioCodecDigiDisable() As Boolean
        Set(ByVal Value As Boolean)
            ' Boolean
            mvarIsRadioCodecDigiDisable = Value
        End Set
        Get
            IsRadioCodecDigiDisable = mvarIsRadioCodecDigiDisable
        End Get
    End Property

    Public Property AssociatedRadioNr() As Short
        '0 = both, 1, 2
        Set(ByVal Value As Short)
            mvarAssociatedRadioNr = Value
        End Set
        Get
            AssociatedRadioNr = mvarAssociatedRadioNr
        End Get
    End Property

    Public Property IcomCode() As Short
        ' Integer
        Set(ByVal Value As Short)
            mvarIcomCode = Value
        End Set
        Get
            IcomCode = mvarIcomCode
        End Get
    End Property

    Public Property ComPortNum() As Short
        ' Integer
        Set(ByVal Value As Short)
            mvarComPortNum = Value
        End Set
        Get
            ComPortNum = mvarComPortNum
        End Get
    End Property

    Public Property PortAddress() As UShort
        ' Integer
        Set(ByVal Value As UShort)
            mvarPortAddress = Value
        End Set
        Get
            PortAddress = mvarPortAddress
        End Get
    End Property

    Public Property CWSpeed() As Short
        Set(ByVal Value As Short)
            mvarCWSpeed = Value
        End Set
        Get
            CWSpeed = mvarCWSpeed
        End Get
    End Property

    Public Property PTTDelay() As Short
        ' Integer
        Set(ByVal Value As Short)
            mvarPTTDelay = Value
        End Set
        Get
            PTTDelay = mvarPTTDelay
        End Get
    End Property


    Public Property PortSpeed() As String
        Set(ByVal Value As String)
            mvarPortSpeed = Value
        End Set
        Get
            PortSpeed = mvarPortSpeed
        End Get
    End Property

    Public Property PortParity() As String
        Set(ByVal Value As String)
            mvarPortParity = Value
        End Set
        Get
            PortParity = mvarPortParity
        End Get
    End Property

    Public Property PortDataBits() As String
        Set(ByVal Value As String)
            mvarPortDataBits = Value
        End Set
        Get
            PortDataBits = mvarPortDataBits
        End Get
    End Property

    Public Property PortStopBits() As String
        Set(ByVal Value As String)
            mvarPortStopBits = Value
        End Set
        Get
            PortStopBits = mvarPortStopBits
        End Get
    End Property
    Public Property RTSFunction() As String
        Set(ByVal Value As String)
            mvarRTSFunction = Value
        End Set
        Get
            RTSFunction = mvarRTSFunction
        End Get
    End Property

    Public Property DTRFunction() As String
        Set(ByVal Value As String)
            mvarDTRFunction = Value
        End Set
        Get
            DTRFunction = mvarDTRFunction
        End Get
    End Property

    Public Property TCPAddress As String
        Get
            Return mvarTCPAddress
        End Get
        Set(ByVal value As String)
            mvarTCPAddress = value
        End Set
    End Property

    Public Property TCPInitString As String
        Get
            Return mvarTCPInitString
        End Get
        Set(ByVal value As String)
            mvarTCPInitString = value
        End Set
    End Property

    Public Property AssociatedDigWndNr As Short
        Get
            Return mvarAssociatedDigWndNr
        End Get
        Set(ByVal value As Short)
            mvarAssociatedDigWndNr = value
        End Set
    End Property


    Public Property PollingRateOffset As Single
        Get
            PollingRateOffset = mvarPollingRateOffset
        End Get
        Set(ByVal value As Single)
            mvarPollingRateOffset = value
        End Set
    End Property
    Public Property TwoRadioProtocol As String
        'the protocol that this port uses to talk to the two transceivers.
        'Mostly only relevant for an Other port
        Get
            ' Reading turns an empty or unset value into "None" and stores it, so this getter
            ' never returns an empty string.
            If Len(mvarTwoRadioProtocol) = 0 Then mvarTwoRadioProtocol = "None"
            Return mvarTwoRadioProtocol
        End Get
        Set(ByVal value As String)
            mvarTwoRadioProtocol = value
            ' Any text other than exactly "None", including an empty string, marks the port as a
            ' two-radio port.
            IsMK2RPort = (mvarTwoRadioProtocol <> "None")
            ' Only an Other port gets these defaults. They are written every time OTRSP is
            ' assigned, including from GetSettings and copy.
            If mvarTwoRadioProtocol = "OTRSP" And IsOtherPort Then
                'init some values to typical values
                PortSpeed = "9600"
                PortParity = "N"
                PortDataBits = "8"
                PortStopBits = "1"
            End If
        End Set
    End Property


    Public Property RadioName As String             ' none, icom, xlat, hilt etc
        Get
            RadioName = mvarRadioName
        End Get
        Set(ByVal Value As String)
            mvarRadioName = Value
        End Set
    End Property

    Public Property FSFunction As String
        Get
            FSFunction = mvarFSFunction
        End Get
        Set(ByVal Value As String)
            mvarFSFunction = Value

        End Set
    End Property


    Public Sub OpenPort()
        ' Only ports below 9 are opened, but the open state is read from CYRETECCommPort for
        ' every port. The comm object must therefore exist even for higher port numbers.
        If PortNumber < 9 AndAlso CYRETECCommPort.PortOpen = False Then
            CYRETECCommPort.PortOpen = True
        End If

        ' IsPortOpen comes from the driver, so it stays False when the open did not take effect.
        IsPortOpen = CYRETECCommPort.PortOpen

    End Sub

    Public Sub ClosePort()
        ' Ports 9 and up, and ports without a comm object, keep their IsPortOpen flag unchanged.
        If PortNumber < 9 AndAlso Not AlleRelCommon.IsNotObject(CYRETECCommPort) Then
            If CYRETECCommPort.PortOpen = True Then CYRETECCommPort.PortOpen = False

            IsPortOpen = False

        End If
    End Sub

    Public Function IsCWPort() As Boolean
        ' smart port function looking into all radio settings and configuration settings
        IsCWPort = IsActivePort() And IsOtherPort And (DTRFunction = "CW" Or RTSFunction = "CW" Or IsWinKey)

    End Function

    Public Function IsPTTPort() As Boolean
        ' smart port function looking into all radio settings and configuration settings
        IsPTTPort = IsActivePort() And IsOtherPort And (DTRFunction = "PTT" Or RTSFunction = "PTT")
    End Function

    ''' <summary>
    ''' Initializer order matters here. IsOtherPort is set before TwoRadioProtocol, whose setter
    ''' recomputes IsMK2RPort and may reset the serial settings for OTRSP. The serial settings are
    ''' assigned later and restore the source values.
    ''' </summary>
    Public Function copy() As CYRETECPort
        Return New CYRETECPort With {.AssociatedRadioNr = AssociatedRadioNr, .CYRETECCommPort = CYRETECCommPort, .CWSpeed = CWSpeed, .ComPortNum = ComPortNum,
            .DTRFunction = DTRFunction, .FSFunction = FSFunction, .IcomCode = IcomCode, .PortAddress = PortAddress, .IsDigitalPort = IsDigitalPort,
            .IsOtherPort = IsOtherPort, .IsPTTviaRadio = IsPTTviaRadio, .IsPTTviaRadioDigital = IsPTTviaRadioDigital, .IsPTTviaRadioSsb = IsPTTviaRadioSsb, .IsPTTviaRadioCw = IsPTTviaRadioCw,
            .IsDigitalAccPtt = IsDigitalAccPtt, .IsHdwAndSoftPtt = IsHdwAndSoftPtt, .IsRadioCodecDigiDisable = IsRadioCodecDigiDisable, .IsWinKey = IsWinKey,
            .IsMK2RPort = IsMK2RPort, .TwoRadioProtocol = TwoRadioProtocol, .IsAllowExtInterrupts = IsAllowExtInterrupts, .IsDVK = IsDVK,
            .PortDataBits = PortDataBits, .PortNumber = PortNumber, .PortParity = PortParity, .PortSpeed = PortSpeed, .PortStopBits = PortStopBits,
            .PTTDelay = PTTDelay, .RadioType = RadioType, .RadioName = RadioName, .RTSFunction = RTSFunction,
            .AssociatedDigWndNr = AssociatedDigWndNr, .PollingRateOffset = PollingRateOffset, .TCPAddress = TCPAddress, .TCPInitString = TCPInitString}
    End Function


    Public Function IsActivePort() As Boolean
        'a port that is doing some type of communication (radio, digitalinterface, ...)
        Return IsRadioPort() Or IsDigitalPort Or IsOtherPort
    End Function

    Public Sub GetSettings()
        '#####################
        'Get settings from registry
        '#####################

        AssociatedRadioNr = Val(CommonWithPost.GetCYRETECSetting("AssociatedRadioNr" & PortNumber, "1"))
        CWSpeed = CommonWithPost.GetCYRETECSetting("CWSpeed" & If(AssociatedRadioNr = 2, 2, 1), 30)
        DTRFunction = CommonWithPost.GetCYRETECSetting("DTRFunction" & PortNumber, "Always Off")
        FSFunction = CommonWithPost.GetCYRETECSetting("FSFunction" & PortNumber, "None")
        IcomCode = Val(CommonWithPost.GetCYRETECSetting("IcomCode" & PortNumber, "0"))
        PortAddress = Val(CommonWithPost.GetCYRETECSetting("PortAddress" & PortNumber, "0"))
        ComPortNum = Val(CommonWithPost.GetCYRETECSetting("ComPortNum" & PortNumber, "0"))
        IsDigitalPort = CommonWithPost.GetCYRETECSetting("IsDigitalPort" & PortNumber, "False")
        IsOtherPort = CommonWithPost.GetCYRETECSetting("IsOtherPort" & PortNumber, "False")
        IsPTTviaRadioDigital = CommonWithPost.GetCYRETECSetting("IsPTTviaRadioDigital" & PortNumber, "False")
        IsPTTviaRadioSsb = CommonWithPost.GetCYRETECSetting("IsPTTviaRadioSsb" & PortNumber, "False")
        IsPTTviaRadioCw = CommonWithPost.GetCYRETECSetting("IsPTTviaRadioCw" & PortNumber, "False")
        IsDigitalAccPtt = CommonWithPost.GetCYRETECSetting("IsDigitalAccPtt" & PortNumber, "False")
        IsHdwAndSoftPtt = CommonWithPost.GetCYRETECSetting("IsHdwAndSoftPtt" & PortNumber, "False")
        IsRadioCodecDigiDisable = CommonWithPost.GetCYRETECSetting("IsRadioCodecDigiDisable" & PortNumber, "False")
        IsPTTviaRadio = CommonWithPost.GetCYRETECSetting("IsPTTviaRadio" & PortNumber, "False")
        IsWinKey = CommonWithPost.GetCYRETECSetting("IsWinKey" & PortNumber, "False")
        IsMK2RPort = CommonWithPost.GetCYRETECSetting("IsMK2RPort" & PortNumber, "False")        ' default to false
        Dim StoredIsMK2RPort As Boolean = IsMK2RPort

        ' Assigning TwoRadioProtocol recomputes IsMK2RPort from the protocol text. That replaces
        ' the flag read on the line above, and an empty stored value counts as not "None".
        TwoRadioProtocol = CommonWithPost.GetCYRETECSetting("TwoRadioProtocol" & PortNumber, "None")
        If (StoredIsMK2RPort Or IsMK2RPort) And (TwoRadioProtocol = "None") Then TwoRadioProtocol = "MK2R"  'changing user from old version.  MK2RPort setting meant only one option, previously.  Don't break old setups
        IsAllowExtInterrupts = CommonWithPost.GetCYRETECSetting("IsAllowExtInterrupts" & PortNumber, "False")
        IsDVK = CommonWithPost.GetCYRETECSetting("IsDVK" & PortNumber, "False")
        ' These four are read after TwoRadioProtocol. The OTRSP setter overwrites speed, parity,
        ' data and stop bits on an Other port, and reading them afterwards puts back the stored or
        ' default values.
        PortDataBits = CommonWithPost.GetCYRETECSetting("PortDataBits" & PortNumber, "8")
        PortParity = CommonWithPost.GetCYRETECSetting("PortParity" & PortNumber, "N")
        PortSpeed = CommonWithPost.GetCYRETECSetting("PortSpeed" & PortNumber, "4800")
        PortStopBits = CommonWithPost.GetCYRETECSetting("PortStopBits" & PortNumber, "1")
        PTTDelay = CommonWithPost.GetCYRETECSetting("PTTDelay" & PortNumber, "30")
        RadioType = CommonWithPost.GetCYRETECSetting("RadioType" & PortNumber, "0")
        RTSFunction = CommonWithPost.GetCYRETECSetting("RTSFunction" & PortNumber, "Always Off")

        RadioName = CommonWithPost.GetCYRETECSetting("RadioName" & PortNumber, "Manual")
        AssociatedDigWndNr = Val(CommonWithPost.GetCYRETECSetting("AssociatedDigWndNr" & PortNumber, "0"))        'not populated by GetCommonSettings because it's a different structure than typical one then.  new structures need new logic.
        ' Val always treats a period as the decimal separator whatever the Windows locale, so
        ' "1.0" reads as 1 everywhere.
        PollingRateOffset = Val(CommonWithPost.GetCYRETECSetting("PollingRateOffset" & PortNumber, "1.0"))
        'ip address/ init string can be default = Use_default as a marker.  Then we know if the user explicitly set something, or is using the default

        TCPAddress = CommonWithPost.GetCYRETECSetting("TCPRadioAddr" & PortNumber, "")
        ' "Use_Default" only marks that no address was entered. It becomes empty in memory, and
        ' SaveSettings then writes the empty string, not the marker.
        If TCPAddress = "Use_Default" Then TCPAddress = ""
        TCPInitString = CommonWithPost.GetCYRETECSetting("TCPInitString" & PortNumber, "")
        If TCPInitString = "Use_Default" Then TCPInitString = ""

        If PortNumber <= 8 Then
            'check if we have a win16/win8 port or a standard com port
            If (ComPortNum = 0) And (RadioName = "None") And (Not IsDigitalPort) And (Not IsOtherPort) Then 'it's a win16/win8 port, disable handshaking
                DTRFunction = "Always Off"
                RTSFunction = "Always Off"
                PortStopBits = "1"
            End If
            CW.CWPort.SendXMLPortString(PortNumber, "CommPortandPortNum", "Value", CStr(ComPortNum), "", "", "", "")

            ' CYRETECCommPort must already be assigned for ports 8 and below; it is used here
            ' without a null check.
            CYRETECCommPort.PortNumber = PortNumber
        Else

            ' Sends PortNumber plus 92, e.g. port 9 sends 101 (LPT1).
            CW.CWPort.SendXMLPortString(PortNumber, "LptPortandPortNum", "Value", (PortNumber + 92), "", "", "", "")

        End If
    End Sub

    Public Sub SaveSettings()
        '## Version One of Allerel.Config ## First release
        'Sub to write vales and settings to AlleRel.config
        SaveCYRETECSetting("AssociatedRadioNr" & PortNumber, AssociatedRadioNr)

        ' CW speed is stored per radio, not per port. 0 (both) writes both radio keys, 1 or 2
        ' writes one, and any other value writes none. GetSettings reads it back under the
        ' key of the associated radio.
        Select Case AssociatedRadioNr
            Case 0
                SaveCYRETECSetting("CWSpeed" & 1, CWSpeed)
                SaveCYRETECSetting("CWSpeed" & 2, CWSpeed)
            Case 1
                SaveCYRETECSetting("CWSpeed" & 1, CWSpeed)
            Case 2
                SaveCYRETECSetting("CWSpeed" & 2, CWSpeed)
        End Select

        SaveCYRETECSetting("DTRFunction" & PortNumber, DTRFunction)
        SaveCYRETECSetting("FSFunction" & PortNumber, FSFunction)
        SaveCYRETECSetting("IcomCode" & PortNumber, IcomCode)
        SaveCYRETECSetting("PortAddress" & PortNumber, PortAddress)
        SaveCYRETECSetting("ComPortNum" & PortNumber, ComPortNum)
        ' GetSettings never reads IsCWPort, IsPTTPort or IsRadioPort back; it recomputes them from
        ' the other settings.
        SaveCYRETECSetting("IsCWPort" & PortNumber, IsCWPort())  ' from .net on we need to store IsCWPort, otherwise versions before cannot check the logic
        SaveCYRETECSetting("IsDigitalPort" & PortNumber, IsDigitalPort)
        SaveCYRETECSetting("IsOtherPort" & PortNumber, IsOtherPort)
        SaveCYRETECSetting("IsPTTPort" & PortNumber, IsPTTPort())  ' from .net on we need to store IsPTTPort, otherwise versions before cannot check the logic
        SaveCYRETECSetting("IsPTTviaRadioDigital" & PortNumber, IsPTTviaRadioDigital)
        SaveCYRETECSetting("IsPTTviaRadioSsb" & PortNumber, IsPTTviaRadioSsb)
        SaveCYRETECSetting("IsPTTviaRadioCw" & PortNumber, IsPTTviaRadioCw)
        SaveCYRETECSetting("IsDigitalAccPtt" & PortNumber, IsDigitalAccPtt)
        SaveCYRETECSetting("IsHdwAndSoftPtt" & PortNumber, IsHdwAndSoftPtt)
        SaveCYRETECSetting("IsRadioCodecDigiDisable" & PortNumber, IsRadioCodecDigiDisable)
        SaveCYRETECSetting("IsPTTviaRadio" & PortNumber, IsPTTviaRadio)
        SaveCYRETECSetting("IsWinKey" & PortNumber, IsWinKey)
        SaveCYRETECSetting("IsMK2RPort" & PortNumber, IsMK2RPort)
        SaveCYRETECSetting("TwoRadioProtocol" & PortNumber, TwoRadioProtocol)
        SaveCYRETECSetting("IsAllowExtInterrupts" & PortNumber, IsAllowExtInterrupts)
        SaveCYRETECSetting("IsDVK" & PortNumber, IsDVK)
        SaveCYRETECSetting("IsRadioPort" & PortNumber, IsRadioPort())  ' from .net on we need to store isradioport, otherwise versions before cannot check the logic
        SaveCYRETECSetting("PortDataBits" & PortNumber, PortDataBits)
        SaveCYRETECSetting("PortParity" & PortNumber, PortParity)
        SaveCYRETECSetting("PortSpeed" & PortNumber, PortSpeed)
        SaveCYRETECSetting("PortStopBits" & PortNumber, PortStopBits)
        SaveCYRETECSetting("PTTDelay" & PortNumber, PTTDelay)
        SaveCYRETECSetting("RadioType" & PortNumber, RadioType)
        SaveCYRETECSetting("RTSFunction" & PortNumber, RTSFunction)
        SaveCYRETECSetting("RadioName" & PortNumber, RadioName)
        SaveCYRETECSetting("AssociatedDigWndNr" & PortNumber, AssociatedDigWndNr)
        SaveCYRETECSetting("PollingRateOffset" & PortNumber, PollingRateOffset)
        'ipaddress and init string are saved if user enters something.  Otherwise we set them (during port discovery) to the default from the table.
        SaveCYRETECSetting("TCPRadioAddr" & PortNumber, TCPAddress)
        SaveCYRETECSetting("TCPInitString" & PortNumber, TCPInitString)


    End Sub

    Public Function IsRadioPort() As Boolean
        ' smart port function looking into all radio settings and configuration settings
        IsRadioPort = (ComPortNum > 0) AndAlso (RadioType <> 0)
    End Function

    Public Sub SetXmit(ByRef aBoolean As Boolean, ByRef RadioControlPort As PrinterPort, ByRef IsSSBMode As Boolean)
        'Handles ptt
        'assumes that we're never calling this on non-PTT active port

        'digimode: SSB and DVK
        If IsShuttingDown Then Exit Sub
        ' Ptt code for voice keying to drive PTT. So checking dig mode is SSB or CW.
        If IsOtherPort And TypeName(RadioControlPort) <> "Nothing" Then
            ' Voice via Parallel port
            If Not (IsDVK And aBoolean And IsSSBMode) Then
                RadioControlPort.PinSet(16, aBoolean)
            End If
        End If
        ' COM-line PTT applies to any port type whose DTR or RTS function is "PTT", independent of
        ' the parallel pin above.
        If Not AlleRelCommon.IsNotObject(CYRETECCommPort) Then
            'otherwise, PTT via com port. 
            If DTRFunction = "PTT" Then CYRETECCommPort.DTREnable = aBoolean
            If RTSFunction = "PTT" Then CYRETECCommPort.RTSEnable = aBoolean
        End If

    End Sub

    Public Sub SetActiveRadio(ByVal aRadioNr As Short)
        ' A Static local in an instance method persists per instance and starts at 0. The first
        ' request for radio 1 or 2 is always sent, and repeated requests for the same radio send
        ' nothing.
        Static LastRadio As Short
        ' set MK2R radio to aRadioNr
        'Only does something if we have a MK2R port (MK2R specific at the moment)

        If Not (aRadioNr = LastRadio) Then
            Select Case TwoRadioProtocol
                Case "MK2R"
                    ' For example, radio 2 sends "FT2" followed by a carriage return.
                    CYRETECCommPort.Output = "FT" & aRadioNr & vbCr
                Case "OTRSP"
                    If IsSO2V Then  'only radio 1 can exist
                        aRadioNr = 1
                    End If

                    CYRETECCommPort.Output = "TX" & aRadioNr & vbCr
            End Select
            ' LastRadio is updated even when the protocol is neither MK2R nor OTRSP. For SO2V it
            ' holds 1, so every request for radio 2 sends "TX1" again.
            LastRadio = aRadioNr
        End If


    End Sub


    Public Sub RecMK2R(ByRef Index As Short)
        'Because this uses the 'dumb P' command, the radio tracks the band and freq changes and stays on the right memory

        If TwoRadioProtocol = "MK2R" Then
            CYRETECCommPort.Output = "MR" & Index & vbCr
        End If

    End Sub

    Public Sub StopRecMK2R()
        If TwoRadioProtocol = "MK2R" Then
            CYRETECCommPort.Output = "MRS" & vbCr 'RS at the end is the regular 'recording stopped' reply so we can control that easier
        End If

    End Sub


    Public Sub SetMK2RPTT(ByRef aRadioNr As Short, ByRef aBoolean As Boolean)
        ' Indexes 1 and 2 hold the last PTT state sent for each radio and persist across calls on
        ' this instance. aRadioNr must be 1 or 2: 0 takes the radio-2 branch, and larger values
        ' fail only after the command has gone out.
        Static PttRx(2) As Boolean             'track which radio is keyed

        If TwoRadioProtocol = "MK2R" Then

            If (aRadioNr = 1) Then
                ' CShort(True) is -1 in VB, so the negation gives 1 or 0. Keying radio 1 while
                ' radio 2 is keyed sends "P11", and unkeying it sends "P01".
                CYRETECCommPort.Output = "P" & -CShort(aBoolean) & -CShort(PttRx(2)) & vbCr
            Else
                CYRETECCommPort.Output = "P" & -CShort(PttRx(1)) & -CShort(aBoolean) & vbCr
            End If

            PttRx(aRadioNr) = aBoolean

        End If

    End Sub

    Public Sub SetOtrsp(ByRef Otrspcmd As String, ByRef aRadioNr As Short)
        CYRETECCommPort.Output = Otrspcmd & vbCr
    End Sub

    Public Sub SetStereo(ByVal aRadioNr As Short, ByRef aBoolean As Boolean)
        '  thread unsafe parallel port code.  Don't use in threads

        Select Case TwoRadioProtocol
            Case "MK2R"
                'stereo means dual watch on old MK2R
                If aBoolean Then
                    CYRETECCommPort.Output = "FRS" & vbCr
                Else
                    CYRETECCommPort.Output = "FR" & aRadioNr & vbCr
                End If
                ' Stored as text, e.g. radio 2 with stereo on gives "2True".
                oldstereovalue = aRadioNr & aBoolean
            Case "OTRSP"
                If IsSO2V Then  'use VFO setting command
                    If aBoolean Then
                        CYRETECCommPort.Output = "VFO" & aRadioNr & "S" & vbCr
                    Else
                        CYRETECCommPort.Output = "VFO" & aRadioNr & vbCr
                    End If
                Else

                    If aBoolean Then
                        CYRETECCommPort.Output = "RX" & aRadioNr & "S" & vbCr
                    Else
                        CYRETECCommPort.Output = "RX" & aRadioNr & vbCr
                    End If
                End If

                oldstereovalue = aRadioNr & aBoolean
            Case Else
                'do nothing

        End Select


    End Sub


    Public Sub SetAntenna(ByVal aRadioNr As Short, ByVal AntennaCode As Short)
        'set the antenna associated with radio aRadioNr to the given antennacode
        'translate antenna code to hex

        'antenna code -1  = initial value of antenna.  Don't send this
        If AntennaCode < 0 Then
            ' A negative code, such as the initial -1, is sent as antenna 0.
            AntennaCode = 0
        End If
        If IsSO1V AndAlso (aRadioNr = 2) Then AntennaCode = 0   'If no antenna on RX, set ant1 for RX2

        Select Case TwoRadioProtocol
            Case "MK2R"
                If AntennaCode > 15 Then Exit Sub
                ' Format pads to two digits, e.g. radio 1 antenna 3 sends "AS103". Codes above 15
                ' send nothing.
                CYRETECCommPort.Output = "AS" & aRadioNr & Format(AntennaCode, "00") & vbCr
            Case "OTRSP"
                'SO2V can handle only 1 rig.
                If IsSO2V Then
                    aRadioNr = 1    'makes life easier
                End If

                ' There is no upper limit here, so a code of 123 is sent as three digits.
                CYRETECCommPort.Output = "AUX" & aRadioNr & Format(AntennaCode, "00") & vbCr
        End Select
    End Sub

    Public Function SetDVK(ByRef aRadioNr As Short, ByRef MessageNumber As Short) As Boolean
        Dim retval As Boolean = False

        ' Non-DVK ports and any protocol other than MK2R return False without sending anything.
        If Not IsDVK Then Exit Function
        Select Case TwoRadioProtocol
            Case "MK2R"
                Dim X As Short
                X = MessageNumber
                ' -1 to -9 send "MR" with the digit, the same command RecMK2R sends. 0 sends "MA",
                ' and 1 to 9 send "MP" with the digit. Values outside -9 to 9 send nothing but
                ' still return True.
                Select Case X
                    Case -9 To -1
                        CYRETECCommPort.Output = "MR" & -1 * MessageNumber & vbCr
                    Case 0
                        CYRETECCommPort.Output = "MA" & vbCr
                    Case 1 To 9
                        CYRETECCommPort.Output = "MP" & MessageNumber & vbCr
                End Select
                retval = True
        End Select
        Return retval
    End Function


    Public Sub UpdateWinkeySettings()
        ' code to set up the winkey object attributes
        '  we collect all the info and pass it to the actual iocp driver via the con object cwport
        'each port has its own WinKeyobject.  We call it multiple times in this sub, one for each port that threads can open to access it.
        Try
            If IsWinKey = False Then Exit Sub
            If AlleRelCommon.IsNotObject(CYRETECCommPort) Then Exit Sub
            ' Keyer options are pushed to CW.CWPort only while the comm port is closed. The init
            ' below runs in every case.
            If CYRETECCommPort.PortOpen = False Then

                If AlleRelCommon.IsNotObject(CW.CWPort) = False Then
                    CW.CWPort.IsWinKey = True
                    Select Case AlleRelCommon.KeyingMode
                        Case 0
                            ' KeyingMode values outside 0 to 3 leave the previously set mode in
                            ' place.
                            CW.CWPort.WinkeyKeyingMode = 16     'Auto define.
                        Case 1
                            CW.CWPort.WinkeyKeyingMode = 0      'single Paddle mode 2
                        Case 2
                            CW.CWPort.WinkeyKeyingMode = 32     'Mode A
                        Case 3
                            CW.CWPort.WinkeyKeyingMode = 48     'mode B
                    End Select

                    CW.CWPort.IsWinkeyAutospace = AlleRelCommon.IsWinkeyAutospace
                    ' Taken together, the four checks turn sidetone on if either option is set,
                    ' and paddle-only follows its own option. For example, paddle-only alone turns
                    ' both flags on.
                    If (AlleRelCommon.IsWinkeySidetone = False) And (AlleRelCommon.IsWinkeyPaddleOnlySidetone = False) Then
                        CW.CWPort.IsWinkeySidetone = False
                        CW.CWPort.IsWinkeyPaddelOnlySidetone = False
                    End If
                    If (AlleRelCommon.IsWinkeySidetone = True) And (AlleRelCommon.IsWinkeyPaddleOnlySidetone = False) Then
                        CW.CWPort.IsWinkeySidetone = True
                        CW.CWPort.IsWinkeyPaddelOnlySidetone = False
                    End If
                    If (AlleRelCommon.IsWinkeySidetone = False) And (AlleRelCommon.IsWinkeyPaddleOnlySidetone = True) Then
                        CW.CWPort.IsWinkeySidetone = True
                        CW.CWPort.IsWinkeyPaddelOnlySidetone = True
                    End If
                    If (AlleRelCommon.IsWinkeySidetone = True) And (AlleRelCommon.IsWinkeyPaddleOnlySidetone = True) Then
                        CW.CWPort.IsWinkeySidetone = True
                        CW.CWPort.IsWinkeyPaddelOnlySidetone = True
                    End If
                    ' The stored value is passed plus one, e.g. 4 is sent as 5.
                    CW.CWPort.WinkeyToneFreq = CShort(CStr(AlleRelCommon.WinkeyToneFreq + 1))

                    CW.CWPort.ReversePaddles(AlleRelCommon.IsReversePaddles)
                    CW.CWPort.IgnoreWinkeyPot = AlleRelCommon.IgnoreWinkeyPot
                    CW.CWPort.UseSpeedPot = AlleRelCommon.UseWinkeyPot
                    CW.CWPort.IndependentPot = AlleRelCommon.UseIndependentPot

                End If

            End If

            'for the time being this objects copy of the object always works on com1.  we never change it's portnummber, but call it's init.
            'the com port of this class is used to send an open command to the iocp driver to open the right port
            Try
                CW.CWPort.WinkeyObj().init(PortNumber)
            Catch ex As Exception
                OpenError(ex)

            End Try

        Catch ex As Exception
            ' + binds tighter than &, so PortNumber 2 is reported as "COM3".
            HandleError(ex, "COM" & PortNumber + 1, "", "")
        End Try
    End Sub

    Public Sub SetRTSDTR()

        ' code to set up the winkey type object connected to the port, or update the winkey type object.
        '  most important check:  PortOpen = false.  Open logic if you need to open the port
        Try
            ' Ports above 8 only get footswitch setup; no line or handshake settings are applied
            ' to them.
            If PortNumber > 8 Then
                ' lpt port.  set up footswitch, timers that do reads and write to the port and call the notifier when value matches.

                If IsFSPort() Then
                    CW.CWPort.InitializeFootswitch(PortNumber)

                Else
                    CW.CWPort.ClearFootswitch(PortNumber)
                End If
                Exit Sub
            End If
            ' This uses CYRETECCommPort before the null check below, so the comm object must
            ' exist for ports 8 and below.
            CYRETECCommPort.ComPortNum = ComPortNum
            ' Win16 port code
            If IsWinKey Then
                If AlleRelCommon.IsNotObject(CYRETECCommPort) Then Exit Sub
                If Not AlleRelCommon.IsNotObject(CW.CWPort) Then
                    CW.CWPort.IsWinKey = True
                    Select Case AlleRelCommon.KeyingMode
                        Case 0
                            CW.CWPort.WinkeyKeyingMode = 16     'Auto define.  Don't use undocumented mode 4f
                        Case 1
                            CW.CWPort.WinkeyKeyingMode = 0      'single Paddle mode 2
                        Case 2
                            CW.CWPort.WinkeyKeyingMode = 32     'Mode A
                        Case 3
                            CW.CWPort.WinkeyKeyingMode = 48     'mode B
                    End Select

                    CW.CWPort.IsWinkeyTwoLeadPot = AlleRelCommon.IsWinkeyTwoLeadPot
                    CW.CWPort.IsWinkeyAutospace = AlleRelCommon.IsWinkeyAutospace
                    CW.CWPort.IsWinkeyUse2ndOutput = AlleRelCommon.IsWinkeyUse2ndOutput
                    If (AlleRelCommon.IsWinkeySidetone = False) And (AlleRelCommon.IsWinkeyPaddleOnlySidetone = False) Then
                        CW.CWPort.IsWinkeySidetone = False
                        CW.CWPort.IsWinkeyPaddelOnlySidetone = False
                    End If
                    If (AlleRelCommon.IsWinkeySidetone = True) And (AlleRelCommon.IsWinkeyPaddleOnlySidetone = False) Then
                        CW.CWPort.IsWinkeySidetone = True
                        CW.CWPort.IsWinkeyPaddelOnlySidetone = False
                    End If
                    If (AlleRelCommon.IsWinkeySidetone = False) And (AlleRelCommon.IsWinkeyPaddleOnlySidetone = True) Then
                        CW.CWPort.IsWinkeySidetone = True
                        CW.CWPort.IsWinkeyPaddelOnlySidetone = True
                    End If
                    If (AlleRelCommon.IsWinkeySidetone = True) And (AlleRelCommon.IsWinkeyPaddleOnlySidetone = True) Then
                        CW.CWPort.IsWinkeySidetone = True
                        CW.CWPort.IsWinkeyPaddelOnlySidetone = True
                    End If
                    CW.CWPort.WinkeyPin5Func = CShort(CStr(AlleRelCommon.WinkeyPin5Func))
                    CW.CWPort.WinkeyToneFreq = CShort(CStr(AlleRelCommon.WinkeyToneFreq + 1))
                    CW.CWPort.PTTDelay = PTTDelay
                    CW.CWPort.ReversePaddles(AlleRelCommon.IsReversePaddles)
                    CW.CWPort.LeadTime(CShort(AlleRelCommon.WinkeyLeadTime))
                    CW.CWPort.TailTime(CShort(AlleRelCommon.WinkeyTailTime))
                    CW.CWPort.CharExtension(CShort(AlleRelCommon.WinkeyCharExtension))
                    CW.CWPort.KeyComp(CShort(AlleRelCommon.WinkeyKeyCompensation))
                    CW.CWPort.HangTime(CShort(AlleRelCommon.WinkeyHangTime))
                    CW.CWPort.IgnoreWinkeyPot = AlleRelCommon.IgnoreWinkeyPot
                    CW.CWPort.UseSpeedPot = AlleRelCommon.UseWinkeyPot
                    CW.CWPort.IndependentPot = AlleRelCommon.UseIndependentPot
                    CW.CWPort.Weight = AlleRelCommon.CWWeight / 100

                    If IsFSPort() Then
                        CW.CWPort.InitializeFootswitch(PortNumber)
                        Try
                            If CYRETECCommPort.PortOpen = False Then
                                CYRETECCommPort.PortOpen = True
                            End If
                        Catch ex As Exception
                            OpenError(ex)
                        End Try
                    Else
                        CW.CWPort.ClearFootswitch(PortNumber)
                    End If

                    'for the time being this objects copy of the object always works on com1.  we never change it's portnummber, but call it's init.
                    'the com port of this class is used to send an open command to the iocp driver to open the right port
                    Try
                        CW.CWPort.WinkeyObj().init(PortNumber)
                    Catch ex As Exception
                        OpenError(ex)

                    End Try

                End If
                Exit Sub

            ElseIf (PortNumber < 10) And Not AlleRelCommon.IsNotObject(CYRETECCommPort) Then  'not CW port but external port
                CYRETECCommPort.ComPortNum = ComPortNum
                ' For a CW port, Initialize runs before the port is opened. The footswitch step
                ' below also opens it if it is still closed.
                If IsCWPort() Then
                    CW.CWPort.Initialize(PortNumber)     ' this inits the object and the port.
                    Try
                        ' open and initialize footswitch (if any)
                        If CYRETECCommPort.PortOpen = False Then
                            CYRETECCommPort.PortOpen = True
                        End If

                    Catch ex As Exception
                        OpenError(ex)

                    End Try
                End If

                If IsFSPort() Then
                    CW.CWPort.InitializeFootswitch(PortNumber)
                    Try
                        If CYRETECCommPort.PortOpen = False Then
                            CYRETECCommPort.PortOpen = True
                        End If
                    Catch ex As Exception
                        OpenError(ex)
                    End Try
                Else
                    CW.CWPort.ClearFootswitch(PortNumber)
                End If
            End If

            'standard code
            ' For other ports.
            If Not AlleRelCommon.IsNotObject(CYRETECCommPort) Then
                ' Handshaking is reset first so that either line set to "Handshake" can turn it
                ' back on. Any other line function leaves it off.
                CYRETECCommPort.Handshaking = 0
                Select Case RTSFunction
                    Case "Always On"
                        CYRETECCommPort.RTSEnable = True
                    Case "Handshake"
                        CYRETECCommPort.Handshaking = 2
                    ' "CW" leaves the RTS level as it is. When both lines are "CW", DTR is handled
                    ' second, so IsSendingViaDTR ends up True.
                    Case "CW"
                        CYRETECCommPort.IsSendingViaDTR = False
                    Case Else   ' "None"
                        ' Any unlisted value, including the default "Always Off", drives RTS low.
                        CYRETECCommPort.RTSEnable = False
                End Select

                Select Case DTRFunction

                    Case "Always On"
                        CYRETECCommPort.DTREnable = True
                    Case "Handshake"
                        CYRETECCommPort.Handshaking = 2
                    Case "CW"
                        CYRETECCommPort.IsSendingViaDTR = True
                    Case Else   ' "None"
                        ' Any unlisted value, including the default "Always Off", drives DTR low.
                        CYRETECCommPort.DTREnable = False
                End Select

                Try
                    ' Inactive ports are not opened but still get their line settings. IsPortOpen
                    ' reflects the driver state either way.
                    If IsActivePort() = True Then
                        If (CYRETECCommPort.PortOpen = False) Then
                            CYRETECCommPort.PortOpen = True           ' Here is the open of the port in driver
                        End If
                    End If
                    IsPortOpen = CYRETECCommPort.PortOpen    ' this sets port open to update radiosetup and its right column.  It checks the set variable for all ports 1-8
                Catch ex As Exception
                    OpenError(ex)
                End Try
            End If


        Catch ex As Exception
            HandleError(ex, "COM" & PortNumber + 1, "", "")
        End Try
    End Sub

#Region "open"
    Private Sub OpenError(ByVal e As Exception)
        '  to be used in  port open errors.  uses exception thrown
        Select Case Err.Number
            Case Is = 8005
                ' error :Access Denied.
                ' MMTTY ports are opened even though they are used for RTS/DTR
                ' There are checks below to see if we want to ignore the Access Denied
                ' error.
                If Len(MMTTYPTTPort1) > 0 Then
                    ' Only the last character of the MMTTY port setting is compared with the
                    ' one-based port number. For example, PortNumber 2 matches any setting ending
                    ' in "3", and a match suppresses the message.
                    If PortNumber + 1 = Right(MMTTYPTTPort1, 1) Then 'no blank first time through

                    Else
                        If Len(MMTTYPTTPort2) > 0 Then
                            If PortNumber + 1 = Right(MMTTYPTTPort2, 1) Then

                            Else
                                MsgBox("Port " & CStr(PortNumber + 1) & " is already open", vbCritical, "Open Error")      'MMTY check has failed
                            End If
                        Else
                            MsgBox("Port " & CStr(PortNumber + 1) & " is already open", vbCritical, "Open Error")
                        End If
                    End If

                Else
                    If Len(MMTTYPTTPort2) > 0 Then
                        If PortNumber + 1 = Right(MMTTYPTTPort2, 1) Then

                        Else
                            MsgBox("Port " & CStr(PortNumber + 1) & " is already open", vbCritical, "Open Error")
                        End If
                    Else
                        MsgBox("Port " & CStr(PortNumber + 1) & " is already open", vbCritical, "Open Error")

                    End If
                End If

            Case Else   ' not open error 8005
                MsgBox("Error opening port " & CStr(PortNumber + 1), MsgBoxStyle.Critical, "Open Error")

        End Select

    End Sub
#End Region

    Public Sub KickWinkey()
        '  Kick winkey port for watchdog timer.
        'stub for now
        ' we keep it out, because open may cause occasional blocks to wait for event loops in driver.
    End Sub

    Public Sub SetPortSettings(ByVal speed As String, ByVal parity As String, ByVal databits As String, ByVal stopbits As String, ByVal DTRFunc As String, ByVal RTSFunc As String)
        PortSpeed = speed
        PortParity = parity
        PortDataBits = databits
        PortStopBits = stopbits
        DTRFunction = DTRFunc
        RTSFunction = RTSFunc
    End Sub

    Public Sub SetPortSettings()
        ' Builds the settings string, e.g. "9600,N,8,1".
        CYRETECCommPort.Settings = PortSpeed & "," & PortParity & "," & PortDataBits & "," & PortStopBits
        ' Either line set to "Handshake" turns on handshaking for the whole port.
        If DTRFunction = "Handshake" Or RTSFunction = "Handshake" Then
            CYRETECCommPort.Handshaking = 2
        Else
            CYRETECCommPort.Handshaking = 0
        End If


    End Sub

    Public Function Description() As String
        '##
        'Since we have .ToString, this is obsolete.
        'It was only used in the confiuration with List A as a global
        Dim retStr As String = ""
        ' Returns an empty string for inactive ports.
        If Me.IsActivePort Then retStr = ShortDescription()
        Return retStr
    End Function
    Function Append(ByRef aStr As String, ByRef NewStr As String) As String
        ' An empty first string yields NewStr with no leading comma.
        If Len(aStr) > 0 Then
            Append = aStr & "," & NewStr
        Else
            Append = NewStr
        End If

    End Function


    Function ShortDescription() As String
        '##
        'used only for internal logging to file, and to set port description for packet
        Dim retStr As String = ""
        If Me.IsActivePort Then
            'this and the below line inserted to prevent CTS/RTS/IP/other ports from being built
            If Me.IsRadioPort Then
                ' Sample results: a radio COM port with DTR "PTT" gives
                ' "4800,N,8,1,DTR=PTT,RTS=Always Off,Tx=1". A parallel Other port with no rig, for
                ' both radios, gives "Pin17=CW,Pin16=PTT,Tx=Both".
                retStr = Me.PortSpeed & "," & Me.PortParity & "," & Me.PortDataBits & "," & Me.PortStopBits
            End If
            '## CTS/RTS Assignment
            'adds the handshaking setting for second instance of the CYRETEC Logger.  This is for 'unhandled exeption'problems
            'after first instance of the logger is closeed.
            If Me.DTRFunction = "Handshake" Or Me.RTSFunction = "Handshake" Then
                retStr = Append(retStr, "Handshake")

            End If

            If Me.IsComport Then
                'Pin17 has the same value as DTR.  We don't write it back out to registry - it's a computed value.
                ' same with pin22
                '## CAT I/F or Mic Keying I/F
                If Me.DTRFunction <> "Handshake" Then retStr = Append(retStr, "DTR=" & Me.DTRFunction)
                If Me.RTSFunction <> "Handshake" Then retStr = Append(retStr, "RTS=" & Me.RTSFunction)

            Else

                retStr = Append(retStr, "Pin17=CW")
                retStr = Append(retStr, "Pin16=PTT")

            End If

            'if is winkey = true, for the time being, the Both setting gives a winkey that can switch between both logger ports.
            '                and the Tx= entry is ignored.
            retStr = Append(retStr, "Tx=")
            If Me.AssociatedRadioNr = 0 Then
                retStr = retStr & "Both"
            Else
                retStr = retStr & Me.AssociatedRadioNr
            End If
        End If
        Return retStr
    End Function


    Public Sub SetOtherDefaults()
        ' if port is 'other' then set CW and PTT pin to the default for a paralel port
        If IsOtherPort And PortNumber > 8 Then
            DTRFunction = "CW"
            RTSFunction = "PTT"
        End If
    End Sub

    Public Function IsComport() As Boolean
        IsComport = PortNumber <= 8
    End Function


    Public Function AdjPortAddress() As UShort
        ' A zero address is replaced by the default and kept in PortAddress, so this call changes
        ' the port's settings.
        If Me.PortAddress = 0 Then Me.PortAddress = CW.DefaultPortAddress(Me.ComPortNum)
        If Me.PortNumber <= 8 Then      'since dtr wasn't turned on with portaddress below, set it here
            ' COM ports add 4 to the base and others add 2, e.g. base 1000 returns 1004 or 1002.
            ' The UShort result overflows for a base above 65531.
            Return Me.PortAddress + 4
        Else
            Return Me.PortAddress + 2
        End If


    End Function

    Public Function WindowNumber() As Short
        'return the associatedradionumber unless you have two radios
        If AlleRelCommon.CYRETECPorts.NumRadios = 2 Then
            WindowNumber = AssociatedRadioNr
        Else
            WindowNumber = CYRETECPorts.WindowNumberForPort(Me)
        End If

    End Function

    Public Function IsFSPort() As Boolean
        ' A footswitch port must also be active; FSFunction alone is not enough.
        IsFSPort = IsActivePort() And (FSFunction <> "None")
    End Function

    Public Function IsFSOn(Optional ByRef RadioControlPort As PrinterPort = Nothing) As Boolean  'footswitch
        Try
            IsFSOn = False              ' initialization
            If Not AlleRelCommon.IsNotObject(RadioControlPort) Then
                If IsOtherPort And TypeName(RadioControlPort) <> "Nothing" And FSFunction <> "None" And Not IsComport() Then
                    ' Pin 15 is read inverted, so a low pin means pressed. A pressed parallel
                    ' footswitch returns True without checking the COM port.
                    IsFSOn = Not RadioControlPort.PinGet(15)
                    If IsFSOn Then Exit Function
                End If
            End If
            If Not AlleRelCommon.IsNotObject(CYRETECCommPort) Then
                If FSFunction <> "None" Then
                    'when we are sending we have the port disabled and hence we'll get false data
                    If Not SharedCode.IsSending Then
                        ' Otherwise DSR on the comm port decides, and while sending the result
                        ' stays False.
                        IsFSOn = CYRETECCommPort.DSRHolding
                    End If
                End If

            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Function

    Public Sub MK2ROnComm()
        Dim AsciiX As Short

        AsciiX = CYRETECCommPort.CommEvent

        '
        ' Here we test for OnComm function
        ' Here should only be receiving a character that files the
        ' the CallCom buffer to a logical end of line.
        '

        If AsciiX = 2 Then
            If InStr(CYRETECCommPort.InpString, "FT") > 0 Then
                FTReceived()
            End If
        End If
    End Sub

    Public Sub FTReceived()
        Debug.Print("received FT from " & PortNumber)
    End Sub

End Class
End Namespace
