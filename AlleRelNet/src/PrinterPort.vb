Namespace AlleRel.Net
''' <summary>
''' Keeps the last byte written to each register, so one pin can be changed without disturbing the
''' other bits of the same register.
''' </summary>
Friend Class PrinterPort

    Private mvarRegC As Byte, mvarRegD As Byte, mvarRegS As Byte, mvarBasePort As UInt16

    Public Property RegC() As Byte
        Get
            RegC = mvarRegC
        End Get
        Set(ByVal Value As Byte)
            mvarRegC = Value
        End Set
    End Property

    Public Property RegD() As Byte
        Get
            RegD = mvarRegD
        End Get
        Set(ByVal Value As Byte)
            mvarRegD = Value
        End Set
    End Property

    Public Property RegS() As Byte
        Get
            RegS = mvarRegS
        End Get
        Set(ByVal Value As Byte)
            mvarRegS = Value
        End Set
    End Property

    Public Property BasePort() As UInt16
        Get
            BasePort = mvarBasePort
        End Get
        Set(ByVal Value As UInt16)
            mvarBasePort = Value
        End Set
    End Property

    ''' <summary>
    ''' Pins 2 to 9 map to RegD bits of value 1 to 128 at offset 0, with True driving the bit high.
    ''' The other pins go to RegC at offset 2. Pins 1, 14 and 17 are inverted, so True clears their
    ''' bit.
    ''' </summary>
    Public Sub PinSet(ByRef pin As Int16, ByRef aBool As Boolean)

        Select Case pin

            Case 1
                RegC = SetP(aBool, RegC, 2, 1, False)

            Case 2
                RegD = SetP(aBool, RegD, 0, 1, True)

            Case 3
                RegD = SetP(aBool, RegD, 0, 2, True)

            Case 4
                RegD = SetP(aBool, RegD, 0, 4, True)

            Case 5
                RegD = SetP(aBool, RegD, 0, 8, True)

            Case 6
                RegD = SetP(aBool, RegD, 0, 16, True)

            Case 7
                RegD = SetP(aBool, RegD, 0, 32, True)

            Case 8
                RegD = SetP(aBool, RegD, 0, 64, True)

            Case 9
                RegD = SetP(aBool, RegD, 0, 128, True)

            Case 14
                RegC = SetP(aBool, RegC, 2, 2, False)

            Case 16
                RegC = SetP(aBool, RegC, 2, 4, True)

            Case 17
                RegC = SetP(aBool, RegC, 2, 8, False)

            Case 33
                RegC = SetP(aBool, RegC, 2, 32, True)

            ' Mask 9 is 1 + 8, so this drives the RegC bits of pins 1 and 17 together in one
            ' write.
            Case 999
                RegC = SetP(aBool, RegC, 2, 9, False)

            ' An unsupported pin only shows a message. No register changes and nothing is written
            ' to the port.
            Case Else
                MsgBox("Unsupported pin specified: " & pin)

        End Select

    End Sub

    Private Sub Class_Initialize_Renamed()
        '--------------------------------------
        'Initialize all registers to 0
        'and the base port to 888
        'Normally, the address of the LPT1 base port is &H378
        '--------------------------------------
        RegC = 0
        RegD = 0
        RegS = 0
        BasePort = &H378S
    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Returns the new register byte, and callers store it back into the register property. The bit
    ''' argument is a mask and may hold several bits, such as 225. The whole byte is written to
    ''' BasePort + PortOffset on every call, even when nothing changed.
    ''' </summary>
    Private Function SetP(ByRef aBool As Boolean, ByRef reg As Byte, ByRef PortOffset As Int16, ByRef bit As Int16, ByRef normal As Boolean) As Byte
        '-------------------------------------------------------------
        ' reg = register contents
        ' PortOffset = base port offset
        ' bit = bits to set or clear
        ' normal = TRUE if 1=TRUE, FALSE if 0=TRUE
        '--------------------------------------------------------------
        Dim bValue As Boolean

        '---Write bits to the register according to normality...
        If normal = True Then
            bValue = aBool
        Else
            bValue = Not aBool
        End If

        '---Set the bit or clear the bit
        If bValue = True Then
            reg = reg Or bit
        Else
            reg = reg And Not bit
        End If

        '   Send BYTE to port
        vbo(BasePort + PortOffset, reg)

        SetP = reg

    End Function

    ''' <summary>
    ''' Each PinSet call is a separate port write, so the outputs change one after another, not all
    ''' at once. Pin 999 covers pins 1 and 17.
    ''' </summary>
    Public Sub SetAll(ByRef aBool As Boolean)

        PinSet(999, aBool)
        PinSet(2, aBool)
        PinSet(3, aBool)
        PinSet(4, aBool)
        PinSet(5, aBool)
        PinSet(6, aBool)
        PinSet(7, aBool)
        PinSet(8, aBool)
        PinSet(9, aBool)
        PinSet(14, aBool)
        PinSet(16, aBool)

    End Sub

    ''' <summary>
    ''' anInt indexes CYRETECPorts. The stored base port is replaced, so later writes go to the new
    ''' address.
    ''' </summary>
    Public Sub SetBasePort(ByRef anInt As Int16)

        BasePort = CYRETECPorts.Item(anInt).PortAddress

    End Sub

    ''' <summary>
    ''' Every code first clears mask 225 (128 + 64 + 32 + 1) in RegD, then sets its own bits. For
    ''' example, code 5 sets 65 = 64 + 1. Bits of value 2 to 16 (pins 3 to 6) keep their state. Code
    ''' 0 only clears. An unknown code writes nothing.
    ''' </summary>
    Public Sub SetAntennaCode(ByRef aCode As Int16)
        '---------------------------------------------------
        '  Set both ports to take them out of configration mode
        '---------------------------------------------------
        Select Case aCode
            Case Is = 0 'FT817 REV A
                RegD = SetP(False, RegD, 0, 225, True)
            Case Is = 1 'FT817 REV B
                RegD = SetP(False, RegD, 0, 225, True) 'set config mode
                RegD = SetP(True, RegD, 0, 1, True)
            Case Is = 2 'FT1000
                RegD = SetP(False, RegD, 0, 225, True) 'set config mode
                RegD = SetP(True, RegD, 0, 32, True)
            Case Is = 3 'FT1000 MKII
                RegD = SetP(False, RegD, 0, 225, True) 'set config mode
                RegD = SetP(True, RegD, 0, 33, True)
            Case Is = 4 'IC706 AU1, ACC2
                RegD = SetP(False, RegD, 0, 225, True) 'set config mode
                RegD = SetP(True, RegD, 0, 64, True)
            Case Is = 5 'IC706 AU2
                RegD = SetP(False, RegD, 0, 225, True) 'set config mode
                RegD = SetP(True, RegD, 0, 65, True)
            Case Is = 6 'All Bash
                RegD = SetP(False, RegD, 0, 225, True) 'set config mode
                RegD = SetP(True, RegD, 0, 96, True)

            Case Is = 7 'YAESU FT80000
                RegD = SetP(False, RegD, 0, 225, True) 'set config mode
                RegD = SetP(True, RegD, 0, 97, True)

            Case Is = 8 'DELCOM RELAY
                RegD = SetP(False, RegD, 0, 225, True) 'set config mode
                RegD = SetP(True, RegD, 0, 128, True)
            Case Is = 9 'DELCOM RELAY MKII
                RegD = SetP(False, RegD, 0, 225, True) 'set config mode
                RegD = SetP(True, RegD, 0, 129, True)

            Case Is = 10 'ACC3
                RegD = SetP(False, RegD, 0, 225, True) 'set config mode
                RegD = SetP(True, RegD, 0, 160, True)

            Case Is = 11 'ACC4
                RegD = SetP(False, RegD, 0, 225, True) 'set config mode
                RegD = SetP(True, RegD, 0, 161, True)

            Case Is = 12 'ACC6
                RegD = SetP(False, RegD, 0, 225, True) 'set config mode
                RegD = SetP(True, RegD, 0, 192, True)
            Case Is = 13 'ACC7
                RegD = SetP(False, RegD, 0, 225, True) 'set config mode
                RegD = SetP(True, RegD, 0, 193, True)
            Case Is = 14 'ALL SS ACC
                RegD = SetP(False, RegD, 0, 225, True) 'set config mode
                RegD = SetP(True, RegD, 0, 224, True)

            Case Is = 15 'ALL SPLIT SS ACC
                RegD = SetP(False, RegD, 0, 225, True) 'set config mode
                RegD = SetP(True, RegD, 0, 225, True)

        End Select
    End Sub

    ''' <summary>
    ''' Only pin 15 is supported, and it is read live from offset 1. RegS keeps just the masked
    ''' value (0 or 8), not the whole status byte. An unsupported pin shows a message and returns
    ''' False.
    ''' </summary>
    Public Function PinGet(ByRef pin As Int16) As Boolean
        '---returns true is the pin is asserted high

        PinGet = False

        Select Case pin
            Case Is = 15
                RegS = GetP(1, 8)

            Case Else
                MsgBox("Unsupported pin specified: " & pin)
                Exit Function
        End Select

        If RegS <> 0 Then
            PinGet = True
        Else
            PinGet = False
        End If

    End Function
    ''' <summary>
    ''' Returns only the masked bits, so any nonzero result means the bit is set.
    ''' </summary>
    Private Function GetP(ByRef PortOffset As Int16, ByRef bit As Int16) As Byte
        '
        ' Reads a bit
        '
        '    PortOffset = base port offset
        '    bit = bit to test

        GetP = CByte(vbi(BasePort + PortOffset)) And bit

    End Function
End Class
End Namespace
