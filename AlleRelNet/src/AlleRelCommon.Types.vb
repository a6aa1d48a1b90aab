' Shared type definitions: fixed-width record layouts for Cabrillo contest log QSO lines in three
' variants, plus enumerations for multiplier scope, message box icons, packet cluster message
' kinds, SO2R operating mode, title bar buttons and trace categories. The structures hold only
' strings, and their VBFixedString widths set each field's size when a record is read or written
' with VB file I/O such as FileGet and FilePut. The power-of-two enums can be combined with Or and
' tested with And, while the others hold single values.
Namespace AlleRel.Net
    Partial Module AlleRelCommon

        ''' <summary>
        ''' Widest layout, with the exchange split into two sent and two received parts plus a
        ''' one-character station number; the field widths add up to 95 characters. The widths only
        ''' take effect through VB file I/O, and a longer string assigned in memory is kept as it
        ''' is.
        ''' </summary>
        Public Structure CabrilloAlternate
            <VBFixedString(7)> Public QSO As String
            <VBFixedString(6)> Public Freq As String
            <VBFixedString(3)> Public Mode As String
            <VBFixedString(11)> Public aDate As String
            <VBFixedString(5)> Public Time As String
            <VBFixedString(11)> Public sentCall As String
            <VBFixedString(5)> Public SentNR As String
            <VBFixedString(11)> Public SentExch1 As String
            <VBFixedString(4)> Public SentExch2 As String
            <VBFixedString(11)> Public RcvdCall As String
            <VBFixedString(5)> Public RcvdNr As String
            <VBFixedString(11)> Public RcvdExch1 As String
            <VBFixedString(4)> Public RcvdExch2 As String
            <VBFixedString(1)> Public stationnr As String
        End Structure

        ''' <summary>
        ''' Layout with one combined sent exchange and one combined received exchange field and no
        ''' station number, 87 characters in total.
        ''' </summary>
        Public Structure CabrilloQSOSS
            <VBFixedString(7)> Public QSO As String
            <VBFixedString(6)> Public Freq As String
            <VBFixedString(3)> Public Mode As String
            <VBFixedString(11)> Public aDate As String
            <VBFixedString(5)> Public Time As String
            <VBFixedString(11)> Public sentCall As String
            <VBFixedString(14)> Public SentExch As String
            <VBFixedString(11)> Public RcvdCall As String
            <VBFixedString(19)> Public RcvdExch As String
        End Structure

        ''' <summary>
        ''' Layout with separate sent and received RST fields and a 15-character Time slot, 93
        ''' characters in total.
        ''' </summary>
        Public Structure CabrilloQSOStd
            <VBFixedString(7)> Public QSO As String
            <VBFixedString(6)> Public Freq As String
            <VBFixedString(3)> Public Mode As String
            <VBFixedString(11)> Public aDate As String
            <VBFixedString(15)> Public Time As String
            <VBFixedString(14)> Public sentCall As String
            <VBFixedString(4)> Public SentRST As String
            <VBFixedString(7)> Public SentExch As String
            <VBFixedString(14)> Public RcvdCall As String
            <VBFixedString(4)> Public RcvdRST As String
            <VBFixedString(7)> Public RcvdExch As String
            <VBFixedString(1)> Public stationnr As String
        End Structure

        ''' <summary>
        ''' Sequential values rather than bit flags, so compare them with = and not with And.
        ''' </summary>
        Public Enum MultPer As Integer
            NoMults = 0
            OncePerBand = 1
            OncePerMode = 2
            OncePerBandAndMode = 3
            OncePerContest = 4
        End Enum

        Friend Enum NIMBIcon As Integer
            Information = 0
            Question = 1
            Err = 2
            Warning = 3
        End Enum

        Private Structure POINTAPI
            Public X As Long
            Public Y As Long
        End Structure

        ''' <summary>
        ''' Each value from 1 up is a distinct bit, so one message can carry several kinds at once,
        ''' for example PacketNewSpot Or CWSpot = 129; PacketOldSpot is 0 and so cannot be detected
        ''' with And.
        ''' </summary>
        Friend Enum PacketMessageType As Integer
            PacketOldSpot = 0
            PacketNewSpot = 1
            PacketWWV = 2
            PacketMessage = 4
            PacketAnnouncement = 8
            PacketFilteredSpot = 16
            PacketMyCallSpotted = 32
            LocalTraceMessage = 64
            CWSpot = 128
            SSBSpot = 256
            DigiSpot = 512
        End Enum

        Public Enum SO2RModeType As Integer
            SO2RManual = 0
            SO2RAuto = 1
            SO2ROneRig = 2
        End Enum

        Public Enum TitleBarButton As Integer
            None = 0
            Minimize = 1
            Maximize = 2
            Close = 3
        End Enum

        ''' <summary>
        ''' Bit flags that select trace categories. TraceAll is 65535, which sets all sixteen low
        ''' bits, so it covers every category here from 1 through 2048 and also four higher bits
        ''' that have no name in this enum.
        ''' </summary>
        Public Enum TraceOption As Integer
            TraceNone = 0
            TraceRadio = 1
            TraceBandmap = 2
            TraceCheckPartial = 4
            TraceMultWindow = 8
            TracePacket = 16
            TraceAvailable = 32
            TraceInfoWindow = 64
            TraceScoreWindow = 128
            tracegeneral = 256
            TraceLog = 512
            TraceDigital = 1024
            TracePerformance = 2048
            TraceAll = 65535
        End Enum

    End Module
End Namespace
