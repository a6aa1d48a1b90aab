' Defines the numeric codes and fixed record layouts of a client-server SDR streaming protocol:
' commands, settings, stream kinds, sample formats and the message types the server returns. Every
' enum is backed by UInteger, and every structure holds only UInteger or UInteger-backed fields,
' so each record is a run of 32-bit values. Client commands begin with a CommandHeader, and server
' messages begin with a MessageHeader.
Option Explicit On
Option Strict On

Namespace AlleRel.Net.SDRSharp.FrontEnds.SpyServer

    Public Enum CommandType As UInteger
        CMD_HELLO = 0
        CMD_GET_SETTING = 1
        CMD_SET_SETTING = 2
        CMD_PING = 3
    End Enum

    Public Enum DeviceType As UInteger
        DEVICE_INVALID = 0
        DEVICE_AIRSPY_ONE = 1
        DEVICE_AIRSPY_HF = 2
        DEVICE_RTLSDR = 3
    End Enum

    ''' <summary>
    ''' The values are bit flags, with IQ 1, AF 2 and FFT 4. STREAM_MODE_FFT_IQ is therefore 4 Or 1
    ''' = 5, and STREAM_MODE_FFT_AF is 4 Or 2 = 6; no defined mode combines IQ with AF.
    ''' </summary>
    Public Enum StreamingMode As UInteger
        STREAM_MODE_IQ_ONLY = 1
        STREAM_MODE_AF_ONLY = 2
        STREAM_MODE_FFT_ONLY = 4
        STREAM_MODE_FFT_IQ = (STREAM_MODE_FFT_ONLY Or STREAM_MODE_IQ_ONLY)
        STREAM_MODE_FFT_AF = (STREAM_MODE_FFT_ONLY Or STREAM_MODE_AF_ONLY)
    End Enum

    Public Enum StreamFormat As UInteger
        STREAM_FORMAT_DINT4 = 0
        STREAM_FORMAT_UINT8 = 1
        STREAM_FORMAT_INT16 = 2
        STREAM_FORMAT_INT24 = 3
        STREAM_FORMAT_FLOAT = 4
        STREAM_FORMAT_COMPRESSED = 17
    End Enum

    ''' <summary>
    ''' IQ, AF and FFT reuse the values 1, 2 and 4 of the matching StreamingMode bits, while 0 marks
    ''' status traffic.
    ''' </summary>
    Public Enum StreamType As UInteger
        STREAM_TYPE_STATUS = 0
        STREAM_TYPE_IQ = 1
        STREAM_TYPE_AF = 2
        STREAM_TYPE_FFT = 4
    End Enum

    ''' <summary>
    ''' Settings are numbered by group: 0-2 apply to streaming as a whole, 100-103 to IQ and 200-205
    ''' to FFT.
    ''' </summary>
    Public Enum SettingType As UInteger
        SETTING_STREAMING_MODE = 0
        SETTING_STREAMING_ENABLED = 1
        SETTING_GAIN = 2
        SETTING_IQ_FORMAT = 100
        SETTING_IQ_FREQUENCY = 101
        SETTING_IQ_DECIMATION = 102
        SETTING_IQ_DIGITAL_GAIN = 103
        SETTING_FFT_FORMAT = 200
        SETTING_FFT_FREQUENCY = 201
        SETTING_FFT_DECIMATION = 202
        SETTING_FFT_DB_OFFSET = 203
        SETTING_FFT_DB_RANGE = 204
        SETTING_FFT_DISPLAY_PIXELS = 205
    End Enum

    ''' <summary>
    ''' The low 16 bits of a header's MessageType: 0-3 control messages, then IQ (100+), AF (200+) and
    ''' FFT (300+) data.
    ''' </summary>
    Public Enum MessageType As UInteger
        MSG_TYPE_DEVICE_INFO = 0
        MSG_TYPE_CLIENT_SYNC = 1
        MSG_TYPE_PONG = 2
        MSG_TYPE_READ_SETTING = 3
        MSG_TYPE_UINT8_IQ = 100
        MSG_TYPE_INT16_IQ = 101
        MSG_TYPE_INT24_IQ = 102
        MSG_TYPE_FLOAT_IQ = 103
        MSG_TYPE_UINT8_AF = 200
        MSG_TYPE_INT16_AF = 201
        MSG_TYPE_INT24_AF = 202
        MSG_TYPE_FLOAT_AF = 203
        MSG_TYPE_DINT4_FFT = 300
        MSG_TYPE_UINT8_FFT = 301
    End Enum

    ''' <summary>
    ''' The first two fields of the device-info message body, which the server sends after the hello.
    ''' </summary>
    Public Structure DeviceInfo
        Public DeviceType As DeviceType
        Public DeviceSerial As UInteger
    End Structure

    ''' <summary>
    ''' The header's MessageType only uses its low 16 bits for the type, so a raw value with higher
    ''' bits set matches no member until they are cleared.
    ''' </summary>
    Public Structure MessageHeader
        Public ProtocolID As UInteger
        Public MessageType As MessageType
        Public StreamType As StreamType
        Public SequenceNumber As UInteger
        Public BodySize As UInteger
    End Structure

    Friend Structure CompressionHeader
        Public CompressionType As CompressionType
        Public UncompressedSize As UInteger
    End Structure

    Friend Enum CompressionType As UInteger
        COMPRESSION_TYPE_NONE = 0
        COMPRESSION_TYPE_ARITHMETIC = 1
    End Enum

    Public Structure CommandHeader
        Public CommandType As CommandType
        Public BodySize As UInteger
    End Structure

    Public Structure ClientHandshake
        Public ProtocolVersion As UInteger
        Public ClientNameLength As UInteger
        ' Followed by the Client Name
    End Structure


    Public Structure SettingTarget
        Public StreamType As StreamType
        Public SettingType As SettingType
        ' Followed by the setting content
    End Structure

End Namespace
