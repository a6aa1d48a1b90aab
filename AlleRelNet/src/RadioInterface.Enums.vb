Namespace AlleRel.Net
Partial Public Class RadioInterface

    ''' <summary>
    ''' The values of RadioInterfaceType. 0 to 3 are the ones the radio set-up gives (RadioCodes
    ''' kNoRadio, kNormalRadio, kRelayRadio, kVFORadio): no interface, a radio on its own port, the
    ''' main radio of an SO2V pair and the VFO B radio of that pair. The others are interface kinds
    ''' of other versions that this one never sets.
    ''' </summary>
    Public Enum RadioInterfaceTypes As Short
        ManualMode = RadioCodes.kNoRadio
        SO2RDirect = RadioCodes.kNormalRadio
        SO2R = RadioCodes.kRelayRadio
        Dual_Rx = RadioCodes.kVFORadio
        RIG = 4
        Omni7 = 5
        SunSdr = 6
        ICOMOldRIT = 7
    End Enum

    ''' <summary>
    ''' Interface kinds the virtual COM port code compares with RadioInterfaceType; only
    ''' InterfaceNone (0) is ever set.
    ''' </summary>
    Public Enum Modes As Short
        InterfaceNone = RadioCodes.kNoRadio
        InterfaceTypeKenwood = 8
        InterfaceTypeKenwoodTwoVirtualComPorts = 9
        InterfaceIcomTwoVirtualComPorts = 10
    End Enum

End Class
End Namespace
