/*
 * Declares a two-member COM dispatch interface called by late binding. Draw takes the same ref
 * short pFFT, size and sampfreq that OnNotifyFFT in _DXMMTEvents delivers, and Clear takes no
 * arguments. DispIds 6 and 7 must match the control's type library.
 */
#pragma warning disable 1591

namespace XMMTLib
{
    /// <summary>
    /// _DXMMWater インターフェイス
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.GuidAttribute("EEBEEE03-7B8C-4817-A28B-6085445F80B0")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4112)))]
    public interface _DXMMWater
    {
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Draw(ref short pFFT, short size, short sampfreq);

        [System.Runtime.InteropServices.DispIdAttribute(7)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Clear();
    }
}
