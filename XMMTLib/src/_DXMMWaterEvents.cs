/*
 * Declares the dispatch interface through which a COM control reports mouse button events, each
 * carrying a single short freq, with a matching delegate for each. The control calls members by
 * DispId. Left down, up and move use 1, 2 and 3, and right down, up and move use 4, 5 and 6.
 * Because binding is by DispId, the right-button members being out of order in the source has no
 * effect.
 */
#pragma warning disable 1591

namespace XMMTLib
{
    /// <summary>
    /// _DXMMWaterEvents インターフェイス
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.GuidAttribute("7FE82F53-2389-4078-A4DF-DA9E853393BE")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4096)))]
    public interface _DXMMWaterEvents
    {
        /// <summary>
        /// Each of the six members takes only freq, so a handler learns nothing beyond that value
        /// and which member was called.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnLMouseDown(short freq);

        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnLMouseUp(short freq);

        [System.Runtime.InteropServices.DispIdAttribute(3)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnLMouseMove(short freq);

        /// <summary>
        /// The right-button events mirror the left ones: up uses DispId 5 and move DispId 6, as
        /// left up and move use 2 and 3.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnRMouseDown(short freq);

        /// <summary>
        /// OnRMouseMove is declared before OnRMouseUp, but DispId 6, not its position, decides
        /// which member the control's Invoke reaches.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnRMouseMove(short freq);

        /// <summary>
        /// DispId 5 makes this the right-button up event regardless of where it is declared.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnRMouseUp(short freq);
    }
    
    /// <summary>
    /// The six delegates keep the single short freq parameter of their interface methods and are
    /// hidden from COM by ComVisible(false).
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMWaterEvents_OnLMouseDownEventHandler(short freq);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMWaterEvents_OnLMouseUpEventHandler(short freq);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMWaterEvents_OnLMouseMoveEventHandler(short freq);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMWaterEvents_OnRMouseDownEventHandler(short freq);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMWaterEvents_OnRMouseMoveEventHandler(short freq);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMWaterEvents_OnRMouseUpEventHandler(short freq);
}
