Namespace AlleRel.Net

''' <summary>
''' The digital modes of a digital interface (DigitalMMTYIo.DigitalMode): RTTY is 1, BPSK31 2,
''' MMVARI FSK 10; CW and AFSK take the codes of the first and the seventh/eighth entries of the
''' engine's mode list.
''' </summary>
Public Enum ModeEnum As Short
    RTTY = 1
    PSK31 = 2
    FSK = 10
    CW = 11
    AFSK = 22
End Enum

''' <summary>
''' How a comm port hands over received data (CYRETECComm.InputMode): as text or as bytes.
''' </summary>
Public Enum InputModeEnum As Short
    comInputModeText = 0
    comInputModeBinary = 1
End Enum

''' <summary>
''' SO2R transmit lockout, in the order of the Tx lockout menu; saved as "SO2R SingleTxLockout"
''' (0 by default).
''' </summary>
Public Enum SingleTxLockoutType As Integer
    MultiTx = 0
    FirstOneWins = 1
    LastOneWins = 2
End Enum

''' <summary>
''' Where a status message goes; Info is the first radio's entry window.
''' </summary>
Public Enum StatusType As Integer
    Info = 1
End Enum

''' <summary>
''' Radio models by their radio code (RadioCodes.k…, CYRETECPort.RadioType). The kinds without a
''' radio code (manual, logging programs, TCP, SO2V layouts) have negative values that no port
''' holds.
''' </summary>
Public Enum RadioType As Short
    None = RadioCodes.kNone
    Kenwood_TS590SG = RadioCodes.kTS590
    Elecraft_K2 = RadioCodes.kK2
    FT_100 = RadioCodes.kFT100
    FT_450 = RadioCodes.kFT450
    FT_817ND = RadioCodes.kFT817
    FT_857 = RadioCodes.kFT857
    FT_897 = RadioCodes.kFT897
    FT_900 = RadioCodes.kFT900
    FTdx1200 = RadioCodes.kFTDX1200
    FT_2000 = RadioCodes.kFT2000
    Icom = RadioCodes.kIC706
    SO2V_Mode = -1
    UcxLog = -2
    CYRETECDirect = -3
    TCP = -4
    MRC = -5
    SO2V_432_144 = -6
    SO2V_1296_144 = -7
End Enum

''' <summary>
''' Yaesu models by radio code, as the Yaesu reply parsers name them. FT8X0_900Com2 and RS8 have
''' no radio code.
''' </summary>
Public Enum RadioTypes As Short
    FT990 = RadioCodes.kFT990
    FT990_1p2 = RadioCodes.kFT990_1p2
    FT8X0_900s = RadioCodes.kFT900
    FT1000MPMK5 = RadioCodes.kFT1000MP
    YaesuFTDX101 = RadioCodes.kFTDX101D
    YaesuFT3000OneBox = RadioCodes.kFTDX3000
    YaesuFT5000 = RadioCodes.kFTDX5000
    FT8X0_900Com2 = -1
    RS8 = -2
End Enum

Public Enum RadioPortTypes As Short
    FT450 = RadioCodes.kFT450
    FT2000 = RadioCodes.kFT2000
End Enum

''' <summary>
''' Icom models by radio code; IC7785 is the IC-7800 family code.
''' </summary>
Public Enum PortRadioType As Short
    IC705 = RadioCodes.kIC705
    IC718 = RadioCodes.kIC718
    IC7100 = RadioCodes.kIC7100
    IC7610 = RadioCodes.kIC7610
    IC7785 = RadioCodes.kIC7800
    IC7851 = RadioCodes.kIC7850_51
    IC9700 = RadioCodes.kIC9700
End Enum

''' <summary>
''' Radio interface kinds some pieces compare with RadioInterface.RadioInterfaceType; this version
''' never sets them (it uses RadioInterface.RadioInterfaceTypes 0 to 3).
''' </summary>
Public Enum InterfaceType As Short
    OmniRig = 13
    FTdx101 = 14
End Enum

Public Enum RadioInterFaceType As Short
    TransverterRadio = 15
End Enum

''' <summary>
''' The Cabrillo line layouts of IContest.CabrilloFormat; 0 means the contest has no Cabrillo log.
''' </summary>
Public Enum CABRILLO_FORMAT As Short
    None = 0
End Enum

''' <summary>
''' The function key message files of a contest (DBSupport.FunctionKeyFileFor's index): SSB, CW
''' and digital messages.
''' </summary>
Public Enum FunctionKeyMode As Integer
    Ssb = 0
    Cw = 1
    Digi = 2
End Enum

End Namespace

Namespace My.Enums
''' <summary>
''' The two radios by number.
''' </summary>
Public Enum RadioNr As Short
    One = 1
    Two = 2
End Enum
End Namespace
