Imports System.Numerics
Imports System.Reflection
Imports System.Runtime.InteropServices

Public Module AirspyHfApi

        Public Enum AirspyHfErr As Integer
            ''' <summary>
            ''' Success
            ''' </summary>
            Success = 0
            ''' <summary>
            ''' Generic error
            ''' </summary>
            [Error] = -1

        End Enum

#Region "  Structures "

        <StructLayout(LayoutKind.Sequential)>
        Public Structure AirspyHfLibVersionT
            Dim MajorVersion As UInteger
            Dim MinorVersion As UInteger
            Dim Revision As UInteger
        End Structure

#End Region '  Structures

#Region "  Data Structures "

        <StructLayout(LayoutKind.Sequential)>
        Public Structure AirspyHfComplexFloatT
            ''' <summary>
            ''' The real part
            ''' </summary>
            Dim RealPart As Single
            ''' <summary>
            ''' The imaginary part
            ''' </summary>
            Dim ImaginaryPart As Single
        End Structure

Public Structure AirspyHfReadPartidSerialnoT
        Dim part_id As UInteger

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Dim serial_no As UInteger() ' static array 4
    End Structure

    <StructLayout(LayoutKind.Sequential)>
Public Structure AirspyHfTransferT

        ''' <summary>
        ''' Pointer to the device (input)
        ''' </summary>
        Dim device As IntPtr

        ''' <summary>
        ''' Pointer to the user supplied context that was passed to airspyhf_start()
        ''' </summary>
        Dim ctx As IntPtr

        ''' <summary>
        ''' Pointer to an array of complex float samples (best speed, output)
        ''' </summary>
        Public samples As IntPtr

        ''' <summary>
        ''' Number of complex samples to follow
        ''' </summary>
        Public sample_count As Integer

        ''' <summary>
        ''' Counts the number of dropped samples from the hardware (output)
        ''' </summary>
        Public dropped_samples As ULong

    End Structure

    <UnmanagedFunctionPointer(CallingConvention.Cdecl)>
    Public Delegate Function AirspyHfSampleBlockCbFn(ByRef transfer As AirspyHfTransferT) As Integer


#End Region '  Data Structures


#Region "  Library routines "

    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_lib_version", CallingConvention:=CallingConvention.Cdecl)>
    Public Sub airspyhf_lib_version(ByRef libVersion As AirspyHfLibVersionT)
    End Sub

#End Region '  Library routines 

#Region "  Direct samping interface "

    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_list_devices", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_list_devices(serials As ULong(), count As Integer) As Integer
    End Function

    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_open_sn", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_open_sn(ByRef device As IntPtr, serialNumber As ULong) As Integer
    End Function

    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_open", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_open(ByRef device As IntPtr) As Integer
    End Function

    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_close", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_close(device As IntPtr) As Integer
    End Function

    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_start", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_start(device As IntPtr, callback As AirspyHfSampleBlockCbFn, ctx As IntPtr) As Integer
    End Function

    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_stop", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_stop(device As IntPtr) As Integer
    End Function

    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_is_streaming", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_is_streaming(device As IntPtr) As Integer
    End Function

#End Region '  Direct sampling interface 

#Region "  Generic setup "

    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_set_freq", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_set_freq(device As IntPtr, freqHz As UInteger) As Integer
    End Function

    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_get_samplerates", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_get_samplerates(device As IntPtr, buffer As UInteger(), len As UInteger) As Integer
    End Function

    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_set_samplerate", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_set_samplerate(device As IntPtr, samplerate As UInteger) As Integer
    End Function

    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_get_calibration", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_get_calibration(device As IntPtr, ByRef ppb As Integer) As Integer
    End Function

    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_set_calibration", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_set_calibration(device As IntPtr, ppb As Integer) As Integer
    End Function

    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_board_partid_serialno_read", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_board_partid_serialno_read(device As IntPtr, ByRef readPartidSerialno As AirspyHfReadPartidSerialnoT) As Integer
    End Function

#End Region '  Generic setup

#Region "  Receiver configuration "

    ''' <summary>
    ''' HF AGC control
    ''' </summary>
    ''' <param name="device">Pointer to device</param>
    ''' <param name="flag">0=off, else on</param>
    ''' <returns>Returns AIRSPYHF_SUCCESS if successful</returns>
    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_set_hf_agc", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_set_hf_agc(device As IntPtr, flag As Byte) As Integer
    End Function

    ''' <summary>
    ''' HF AGC threshold
    ''' </summary>
    ''' <param name="device">Pointer to device</param>
    ''' <param name="flag">0=low, else high</param>
    ''' <returns>Returns AIRSPYHF_SUCCESS if successful</returns>
    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_set_hf_agc_threshold", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_set_hf_agc_threshold(device As IntPtr, flag As Byte) As Integer
    End Function

    ''' <summary>
    ''' HF attenuation control
    ''' </summary>
    ''' <param name="device">Pointer to device</param>
    ''' <param name="value">HF_ATT value</param>
    ''' <remarks>Valid Settings: 0.0dB to 48.0dB in 6.0dB steps</remarks>
    ''' <returns>Returns AIRSPYHF_SUCCESS if successful</returns>
    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_set_hf_att", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_set_hf_att(device As IntPtr, value As Byte) As Integer
    End Function

    ''' <summary>
    ''' HF LNA control
    ''' </summary>
    ''' <param name="device">Pointer to device</param>
    ''' <param name="flag">0=off, else on</param>
    ''' <returns>Returns AIRSPYHF_SUCCESS if successful</returns>
    <DllImport("airspyhf.dll", EntryPoint:="airspyhf_set_hf_lna", CallingConvention:=CallingConvention.Cdecl)>
    Public Function airspyhf_set_hf_lna(device As IntPtr, flag As Byte) As Integer
    End Function

#End Region '  Receiver configuration

End Module
