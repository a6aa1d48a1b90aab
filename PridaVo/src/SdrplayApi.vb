Imports System.Runtime.InteropServices
Public Module SdrplayApi

    Public Enum SdrplayErr As Integer
        ''' <summary>
        ''' Success
        ''' </summary>
        Success = 0
        ''' <summary>
        ''' Fail
        ''' </summary>
        Fail = 1
        ''' <summary>
        ''' Invalid parameter
        ''' </summary>
        InvalidParam = 2
        ''' <summary>
        ''' Requested value is out of range and was clipped
        ''' </summary>
        OutOfRange = 3
        ''' <summary>
        ''' Gain update error
        ''' </summary>
        GainUpdateError = 4
        ''' <summary>
        ''' RF update error
        ''' </summary>
        RfUpdateError = 5
        ''' <summary>
        ''' Fs update error
        ''' </summary>
        FsUpdateError = 6
        ''' <summary>
        ''' Hardware error
        ''' </summary>
        HwError = 7
        ''' <summary>
        ''' Aliasing-avoidance mechanism failed to avoid the signal of interest (RSPdx decimation)
        ''' </summary>
        AliasingError = 8
        ''' <summary>
        ''' Already initialised
        ''' </summary>
        AlreadyInitialised = 9
        ''' <summary>
        ''' Request denied because not initialised
        ''' </summary>
        NotInitialised = 10
        ''' <summary>
        ''' Request denied because the RSP is not enabled
        ''' </summary>
        NotEnabled = 11
        ''' <summary>
        ''' Given hwVer not applicable for
        ''' </summary>
        HwVerError = 12
        ''' <summary>
        ''' Out of memory error
        ''' </summary>
        OutOfMemError = 13
        ''' <summary>
        ''' sdrplay API service not responding
        ''' </summary>
        ServiceNotResponding = 14
        ''' <summary>
        ''' Attempt to start a streaming session while a session is already in progress
        ''' </summary>
        StartPending = 15
        ''' <summary>
        ''' Attempt to uninitialise a streaming session while a session has not yet been initialised
        ''' </summary>
        StopPending = 16
        ''' <summary>
        ''' Invalid mode parameter (RSPduo dual tuner)
        ''' </summary>
        InvalidMode = 17
        ''' <summary>
        ''' Unable to verify RSPduo Master/Slave extRefOutClk setting
        ''' </summary>
        FailedVerification1 = 18
        ''' <summary>
        ''' Unable to verify RSPduo Master/Slave loMode setting
        ''' </summary>
        FailedVerification2 = 19
        ''' <summary>
        ''' Unable to verify RSPduo Master/Slave rspDuoSampleFreq setting
        ''' </summary>
        FailedVerification3 = 20
        ''' <summary>
        ''' Unable to verify RSPduo Master/Slave rfFreq.rfHz setting
        ''' </summary>
        FailedVerification4 = 21
        ''' <summary>
        ''' Unable to verify RSPduo tuner Master/Slave interdependent but fixed parameter settings
        ''' </summary>
        FailedVerification5 = 22
        ''' <summary>
        ''' Unable to verify RSPduo Slave parameters associated with dual tuner operation
        ''' </summary>
        FailedVerification6 = 23
        ''' <summary>
        ''' Service has been updated but this client requires an older version
        ''' </summary>
        InvalidServiceVersion = 24
    End Enum

    Public Const SDRPLAY_TUNER_NEITHER As Integer = 0

    ''' <summary>
    ''' denotes RSPduo tuner 1.
    ''' </summary>
    Public Const SDRPLAY_TUNER_A As Integer = 1

    ''' <summary>
    ''' denotes RSPduo tuner 2.
    ''' </summary>
    Public Const SDRPLAY_TUNER_B As Integer = 2

    ''' <summary>
    ''' denotes both RSPduo tuners.
    ''' </summary>
    Public Const SDRPLAY_TUNER_BOTH As Integer = 3

    Public Const SDRPLAY_MAX_SER_NO_LEN As Integer = 64

    ''' <summary>
    ''' unrecognized or indeterminate mode
    ''' </summary>
    Public Const SDRPLAY_RSPDUOMODE_UNKNOWN As Integer = 0

    ''' <summary>
    ''' Single tuner mode, allows up to 10MHz of instantaneous bandwidth
    ''' </summary>
    Public Const SDRPLAY_RSPDUOMODE_SINGLE_TUNER As Integer = 1

    ''' <summary>
    ''' Dual tuner mode, but both Tuner A and Tuner B are configured to listen to the same RF frequency.
    ''' In this mode each tuner has a maximum bandwidth of 8MHz
    ''' </summary>
    Public Const SDRPLAY_RSPDUOMODE_DUAL_TUNER As Integer = 2

    ''' <summary>
    ''' denotes a dual tuner mode RSPduo master
    ''' </summary>
    Public Const SDRPLAY_RSPDUOMODE_MASTER As Integer = 4

    ''' <summary>
    ''' denotes a dual tuner mode RSPduo slave
    ''' </summary>
    Public Const SDRPLAY_RSPDUOMODE_SLAVE As Integer = 8

    ''' <summary>
    ''' Value of hwVer that will appear in GetDevices() return data when an RSP1A is connected to the PC. 
    ''' </summary>
    Public Const SDRPLAY_RSP1A_ID As Byte = 255

    ''' <summary>
    ''' Value of hwVer that will appear in GetDevices() return data when an RSP1B is connected to the PC. 
    ''' </summary>
    Public Const SDRPLAY_RSP1B_ID As Byte = 6

    ''' <summary>
    ''' Value of hwVer that will appear in GetDevices() return data when an RSP1 is connected to the PC. 
    ''' </summary>
    Public Const SDRPLAY_RSP1_ID As Byte = 1

    ''' <summary>
    ''' Value of hwVer that will appear in GetDevices() return data when an RSPduo is connected to the PC. 
    ''' </summary>
    Public Const SDRPLAY_RSPduo_ID As Byte = 3

#Region "  Structures "

    Public Structure SdrplayGainValuesT
        Dim curr As Single
        Dim max As Single
        Dim min As Single
    End Structure

    Public Structure SdrplayGainT
        Dim gRdB As Integer
        Dim LNAstate As Byte
        Dim syncUpdate As Byte
        Dim minGr As Integer
        Dim gainVals As SdrplayGainValuesT
    End Structure

    Public Structure SdrplayRfFreqT
        Dim rfHz As Double
        Dim syncUpdate As Byte
    End Structure

    Public Structure SdrplayDcOffsetTunerT
        Dim dcCal As Byte
        Dim speedUp As Byte
        Dim trackTime As Integer
        Dim refreshRateTime As Integer
    End Structure

    Public Structure SdrplayDecimationT
        Dim enable As Byte
        Dim decimationFactor As Byte
        Dim wideBandSignal As Byte
    End Structure

    Public Structure SdrplayAgcT
        Dim enable As Integer
        Dim setPoint_dBfs As Integer
        Dim attack_ms As UShort
        Dim decay_ms As UShort
        Dim decay_delay_ms As UShort
        Dim decay_threshold_dB As UShort
        Dim syncUpdate As Byte
    End Structure

#End Region '  Structures

#Region "  Data Structures "

    Public Structure SdrplayTunerParamsT
        Dim bwType As Integer
        Dim ifType As Integer
        Dim loMode As Integer
        Dim gain As SdrplayGainT
        Dim rfFreq As SdrplayRfFreqT
        Dim dcOffsetTuner As SdrplayDcOffsetTunerT
    End Structure

    Public Structure SdrplayDcOffsetT
        Dim DCenable As Byte
        Dim IQenable As Byte
    End Structure

    Public Structure SdrplayControlParamsT
        Dim dcOffset As SdrplayDcOffsetT
        Dim decimation As SdrplayDecimationT
        Dim agc As SdrplayAgcT
        ''' <summary>
        ''' applicable to tuner1 only, and only when the RSP is in Master or Single Tuner mode. When used, the master RSP must be running in 2MHz IF mode.
        ''' </summary>
        Dim adsbMode As Integer
    End Structure

    Public Structure SdrplayRspDuoTunerParamsT
        ''' <summary>
        ''' applicable to tuner1 only and when the RSPduo is in Master or Single Tuner mode.
        ''' </summary>
        Dim biasTEnable As Byte

        ''' <summary>
        ''' denotes if the Tuner1 AM port is selected and must be either 0 or 1. If the value is 1, the RF selection parameter rfNotchEnable does not apply and is set to 0. 
        ''' </summary>
        Dim tuner1AmPortSel As Integer

        ''' <summary>
        '''  is applicable to devices which support the tuner1 AM port, and only when the Tuner1 AM port is selected.
        ''' </summary>
        Dim tuner1AmNotchEnable As Byte

        ''' <summary>
        ''' This is enabled when tuner1AmPortSel = 0. When tuner1AmPortSel is set to 1 then this parameter setting becomes superfluous and must be set to 0 by the client application.
        ''' </summary>
        Dim rfNotchEnable As Byte

        ''' <summary>
        ''' This is enabled when tuner1AmPortSel = 0.
        ''' </summary>
        Dim rfDabNotchEnable As Byte

        Dim resetSlaveFlags As SdrplayRspDuoResetSlaveFlagsT
    End Structure

    ''' <summary>
    ''' The structure sdrplay_api_Rsp1aTunerParams is applicable to the RSP1A receiver only. It is used to hold the parameters that are associated with a particular 
    ''' tuner and are not part of sdrplay_api_TunerParams
    ''' </summary>
    Public Structure SdrplayRsp1aTunerParamsT
        ''' <summary>
        ''' is applicable to tuner1 only.
        ''' </summary>
        Dim biasTEnable As Byte
    End Structure

    Public Structure SdrplayRsp2TunerParamsT
        ''' <summary>
        ''' is applicable to tuner1 only.
        ''' </summary>
        Dim biasTEnable As Byte

        ''' <summary>
        ''' denotes the state of control A of the RSP2 AM amplifier and will be either 0 or 1. The RSP driver code ensures that both 
        ''' control A and control B of the AM amplifier are set to the same value at all times.
        ''' </summary>
        Dim amPortSel As Integer

        ''' <summary>
        ''' denotes which antenna input is selected and will be 0, 1 or 2.
        ''' </summary>
        Dim antennaSel As Integer

        ''' <summary>
        ''' denotes the state of the RSP2 RF notch filters and will only be either 0 or 1.
        ''' </summary>
        Dim rfNotchEnable As Byte

    End Structure

    Public Structure SdrplayRspDxTunerParamsT
        Dim hdrBw As Integer
    End Structure


    Public Structure SdrplayRxChannelParamsT
        Dim tunerParams As SdrplayTunerParamsT
        Dim ctrlParams As SdrplayControlParamsT
        ' RSP specific Tuner Parameter byte field structures

        Dim rsp1aTunerParams As SdrplayRsp1aTunerParamsT
        Dim rsp2TunerParams As SdrplayRsp2TunerParamsT
        Dim rspDuoTunerParams As SdrplayRspDuoTunerParamsT
        Dim rspDxTunerParams As SdrplayRspDxTunerParamsT

    End Structure

    Public Structure SdrplayDeviceParamsT
        Dim devParams As IntPtr
        Dim rxChannelA As IntPtr
        Dim rxChannelB As IntPtr
    End Structure

    Public Structure SdrplayDeviceT
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SDRPLAY_MAX_SER_NO_LEN)>
        Public SerNo() As Byte

        Public hwVer As Byte
        Public tuner As Integer
        Public rspDuoMode As Integer
        Public valid As Byte
        Public rspDuoSampleFreq As Double
        Public dev As IntPtr
    End Structure

    Public Structure SdrplayRsp1aParamsT
        Dim rfNotchEnable As Byte

        ''' <summary>
        ''' is for tuner1 and allows for switching the DAB notch filters on a RSP1A on and off
        ''' </summary>
        Dim rfDabNotchEnable As Byte
    End Structure

    Public Structure SdrplayDevParamsT
        Dim ppm As Double
        Dim fsFreq As SdrplayFsFreqT
        Dim syncUpdate As SdrplaySyncUpdateT
        Dim resetFlags As SdrplayResetFlagsT
        Dim mode As Integer
        Dim samplesPerPkt As UInt32
        Dim rsp1aParams As SdrplayRsp1aParamsT
        Dim rsp2Params As SdrplayRsp2ParamsT
        Dim rspDuoParams As SdrplayRspDuoParamsT
        Dim rspDxParams As SdrplayRspDxParamsT
    End Structure

    Public Structure SdrplayFsFreqT
        Dim fsHz As Double
        ''' <summary>
        ''' causes a resync of the samplesPerPkt value on calling Update()
        ''' </summary>
        Dim syncUpdate As Byte
        Dim reCal As Byte
    End Structure

    Public Structure SdrplaySyncUpdateT
        ''' <summary>
        ''' used for syncing samplesPerPkt, gr, rf and fs
        ''' </summary>
        Dim sampleNum As UInt32
        Dim period As UInt32
    End Structure

    Public Structure SdrplayResetFlagsT
        Dim resetGainUpdate As Byte
        Dim resetRfUpdate As Byte
        Dim resetFsUpdate As Byte
    End Structure

    Public Structure SdrplayRspDuoResetSlaveFlagsT
        Dim resetGainUpdate As Byte
        Dim resetRfUpdate As Byte
    End Structure

    Public Structure SdrplayRspDuoParamsT
        ''' <summary>
        ''' is for tuner1 only and is independent of the device hardware version. However when used, the master RSP must be running in 2MHz IF mode.
        ''' </summary>
        Dim extRefOutputEn As Integer
    End Structure

    Public Structure SdrplayRspDxParamsT
        ''' <summary>
        ''' is for the tuner1 HDR mode bias T control
        ''' </summary>
        Dim hdrEnable As Byte

        ''' <summary>
        ''' is for tuner1 only and allows for switching the tuner1 bias-T on and off.
        ''' </summary>
        Dim biasTEnable As Byte

        ''' <summary>
        ''' is used for port selection should become available in the future.
        ''' </summary>
        Dim antennaSel As Integer

        ''' <summary>
        ''' is for tuner1 only and will allow for switching the tuner1 RF notch filter on and off when in the FM band.
        ''' </summary>
        Dim rfNotchEnable As Byte

        Dim rfDabNotchEnable As Byte
    End Structure

    ''' <summary>
    ''' Is for tuner 2 Bias T control
    ''' </summary>
    Public Structure SdrplayRsp2ParamsT
        ''' <summary>
        ''' 0 = external reference output for tuner 2 disabled  ; 1 = external reference output for tuner 2 enabled
        ''' </summary>
        Dim extRefOutputEn As Byte
    End Structure

#End Region '  Data Structures

#Region "  Callback Routines "

    <UnmanagedFunctionPointer(CallingConvention.Cdecl)>
    Public Delegate Sub EventCallbackDelegate(
    ByVal eventId As Integer,
    ByVal tunerS As Integer,
    ByVal params As IntPtr,
    ByVal cbContext As IntPtr
   )


    Public Structure SdrplayStreamCbParamsT
        Dim firstSampleNum As UInt32
        Dim grChanged As Integer
        Dim rfChanged As Integer
        Dim fsChanged As Integer
        Dim numSamples As UInt32
    End Structure

    <UnmanagedFunctionPointer(CallingConvention.Cdecl)>
    Public Delegate Sub StreamCallbackDelegate(
   ByVal xi As IntPtr,
   ByVal xq As IntPtr,
   ByRef [params] As SdrplayStreamCbParamsT,
   ByVal numSamples As UInt32,
   ByVal reset As UInt32,
   ByVal cbContext As IntPtr
   )

    Public Structure SdrplayCallbackFnsT
        Public StreamACbFn As StreamCallbackDelegate
        Public StreamBCbFn As StreamCallbackDelegate
        Public EventCbFn As EventCallbackDelegate
    End Structure


#End Region '  Callback Routines

#Region "  Library routines "

    <DllImport("sdrplay_api.dll", EntryPoint:="sdrplay_api_Open", CallingConvention:=CallingConvention.StdCall)>
    Public Function sdrplay_api_Open() As Integer
    End Function

    <DllImport("sdrplay_api.dll", EntryPoint:="sdrplay_api_Close", CallingConvention:=CallingConvention.StdCall)>
    Public Function sdrplay_api_Close() As Integer
    End Function

    <DllImport("sdrplay_api.dll", EntryPoint:="sdrplay_api_ApiVersion", CallingConvention:=CallingConvention.StdCall)>
    Public Function sdrplay_api_ApiVersion(ByRef apiVer As Single) As Integer
    End Function

    <DllImport("sdrplay_api.dll", EntryPoint:="sdrplay_api_LockDeviceApi", CallingConvention:=CallingConvention.StdCall)>
    Public Function sdrplay_api_LockDeviceApi() As Integer
    End Function

    <DllImport("sdrplay_api.dll", EntryPoint:="sdrplay_api_UnlockDeviceApi", CallingConvention:=CallingConvention.StdCall)>
    Public Function sdrplay_api_UnlockDeviceApi() As Integer
    End Function

    ''' <summary>
    ''' This function is called by the master application to scan, and obtain information about, all the connected RSP SDRs.
    ''' </summary>
    ''' <param name="devices">is set to point to an array of RSP devices that were connected to the PC at the time of calling GetDevices(). See sdrplay_api_Device_t</param>
    ''' <param name="numDevs">will be set to the number of devices connected to the PC at the time of calling GetDevices() and will not exceed maxDevs.</param>
    ''' <param name="maxDevs">specifies the maximum number of device structure elements in the array pointed at by devices that may be filled in.</param>
    <DllImport("sdrplay_api.dll", EntryPoint:="sdrplay_api_GetDevices", CallingConvention:=CallingConvention.StdCall)>
    Public Function sdrplay_api_GetDevices(<[In], Out> devices As SdrplayDeviceT(), ByRef numDevs As UInteger, maxDevs As UInteger) As Integer
    End Function

    ''' <summary>
    ''' This function is called by the master application after having scanned for connected RSP devices using GetDevices().
    ''' </summary>
    <DllImport("sdrplay_api.dll", EntryPoint:="sdrplay_api_SelectDevice", CallingConvention:=CallingConvention.StdCall)>
    Public Function sdrplay_api_SelectDevice(ByRef device As SdrplayDeviceT) As Integer
    End Function

    ''' <summary>
    ''' This function must only be called by the client after having previously selected a device using SelectDevice().
    ''' </summary>
    ''' <param name="device">is set to point to the configuration information of the previously selected device.</param>
    <DllImport("sdrplay_api.dll", EntryPoint:="sdrplay_api_ReleaseDevice", CallingConvention:=CallingConvention.StdCall)>
    Public Function sdrplay_api_ReleaseDevice(ByRef device As SdrplayDeviceT) As Integer
    End Function

    ''' <summary>
    ''' a client must wait for the return code to be SDRPLAY_SUCCESS_ERR and the deviceParm parameter to be non-NULL before attempting 
    ''' to use the returned pointer structure
    ''' </summary>
    ''' <param name="dev">points to the sdrplay_api_Device_t structure of the selected device that was initialised by a previous call to SelectDevice()</param>
    <DllImport("sdrplay_api.dll", EntryPoint:="sdrplay_api_GetDeviceParams", CallingConvention:=CallingConvention.StdCall)>
    Public Function sdrplay_api_GetDeviceParams(dev As IntPtr, ByRef deviceParams As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' This function is called by the master or slave application after having selected, configured and initialised 
    ''' a device using GetDeviceParams(), SelectDevice(), and by setting the master/slave mode, Tuner(s) and SampleFreq in the device parameter block. 
    ''' </summary>
    ''' <param name="cbFns">points to the structure containing pointers to each of the callback functions which must be supplied by the client.</param>
    ''' <param name="cbContext">is a pointer to a client defined structure that will be passed to the callback functions as a parameter.</param>
    <DllImport("sdrplay_api.dll", EntryPoint:="sdrplay_api_Init", CallingConvention:=CallingConvention.StdCall)>
    Public Function sdrplay_api_Init(dev As IntPtr, ByRef cbFns As SdrplayCallbackFnsT, cbContext As IntPtr) As Integer
    End Function

    <DllImport("sdrplay_api.dll", EntryPoint:="sdrplay_api_Uninit", CallingConvention:=CallingConvention.StdCall)>
    Public Function sdrplay_api_Uninit(dev As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' This function allows a user to convert a sdrplay error number it returned by another function into a string
    ''' </summary>
    ''' <param name="err">is the sdrplay error number (sdrplay_api_ErrT type) to be interpreted</param>
    ''' <returns>will be set to point to a locally-held string that represents the error number in human text</returns>
    <DllImport("sdrplay_api.dll", EntryPoint:="sdrplay_api_GetErrorString", CallingConvention:=CallingConvention.StdCall)>
    Public Function sdrplay_api_GetErrorString(err As Integer) As IntPtr
    End Function

    <DllImport("kernel32.dll", EntryPoint:="LoadLibrary", CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Function LoadLibrary(lpFileName As String) As IntPtr
    End Function

#End Region '  Library routines

End Module
