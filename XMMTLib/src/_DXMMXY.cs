/*
 * Declares a two-member COM dispatch interface for a control that draws from data passed by
 * reference. Draw takes the same ref int pXY that OnNotifyXY delivers, and Clear takes no
 * arguments. Both are called through IDispatch with DispIds 7 and 8.
 */
#pragma warning disable 1591

namespace XMMTLib
{
    /// <summary>
    /// _DXMMXY インターフェイス
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.GuidAttribute("BFF74B5E-A2D0-4865-823E-0F91CA52EA7A")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4112)))]
    public interface _DXMMXY
    {
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Draw(ref int pXY);

        [System.Runtime.InteropServices.DispIdAttribute(8)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Clear();
    }
}
