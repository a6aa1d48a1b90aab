/*
 * Declares the dispatch interface for click events from a COM control, with left and right clicks
 * on DispIds 1 and 2. It also declares a delegate for each so .NET handlers can subscribe.
 */
#pragma warning disable 1591

namespace XMMTLib
{
    /// <summary>
    /// _DXMMXYEvents インターフェイス
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.GuidAttribute("15FE58B4-5152-4E06-B6E7-B5C2D40AF884")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4096)))]
    public interface _DXMMXYEvents
    {
        /// <summary>
        /// X and Y arrive as shorts, so reported coordinates lie between -32768 and 32767. Both
        /// click events share this shape.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnLButtonClick(short X, short Y);

        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnRButtonClick(short X, short Y);
    }
    
    /// <summary>
    /// Each delegate mirrors one click event's two short parameters and is kept out of COM by
    /// ComVisible(false).
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMXYEvents_OnLButtonClickEventHandler(short X, short Y);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMXYEvents_OnRButtonClickEventHandler(short X, short Y);
}
