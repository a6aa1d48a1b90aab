/*
 * Declares the outgoing dispatch interface through which the COM control raises events, plus one
 * delegate per event so .NET code can subscribe to them. The control calls these members through
 * IDispatch using DispIds 1 to 10, so those numbers and the Guid must match its type library. Each
 * event's first argument is a short nIndex, the same first parameter the _DXMMT methods take. Each
 * delegate repeats the signature of one interface method so that a handler can be bound to it.
 */
#pragma warning disable 1591

namespace XMMTLib
{
    /// <summary>
    /// _DXMMTEvents インターフェイス
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.GuidAttribute("39642706-D45B-46A9-9685-C7436DF56138")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4096)))]
    public interface _DXMMTEvents
    {
        /// <summary>
        /// btx arrives as a short rather than a bool, so a handler receives the numeric value the
        /// control passes.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnPttEvent(short nIndex, short btx);

        /// <summary>
        /// OnBusyEvent has the same nIndex and short shape as SetBusy in _DXMMT.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnBusyEvent(short nIndex, short bBusy);

        /// <summary>
        /// OnDisconnected and OnConnected carry only nIndex, so which event fired is the whole
        /// message.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnDisconnected(short nIndex);

        [System.Runtime.InteropServices.DispIdAttribute(4)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnCharRcvd(short nIndex, short bChar);

        [System.Runtime.InteropServices.DispIdAttribute(5)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnConnected(short nIndex);

        /// <summary>
        /// wParam and lParam have the same int types that SendMmttyMessage and PostMmttyMessage
        /// take, and lResult is a third int alongside them.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnMessageResult(short nIndex, int wParam, int lParam, int lResult);

        /// <summary>
        /// pNMMT is declared as ref int, so only a single int is typed. Nothing in the signature
        /// gives a count of further values.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnNotifyNMMT(short nIndex, ref int pNMMT);

        /// <summary>
        /// pXY has the same ref int form that _DXMMXY.Draw accepts, so the argument can be passed
        /// on to that method unchanged.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnNotifyXY(short nIndex, ref int pXY);

        /// <summary>
        /// pFFT, size and sampfreq match the parameters of _DXMMWater.Draw one for one. size is the
        /// only count the signature provides for the data behind pFFT.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnNotifyFFT(short nIndex, ref short pFFT, short size, short sampfreq);

        /// <summary>
        /// pStr arrives as a BSTR converted to a managed string and is paired with the short
        /// nProfile.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void OnGetProfileName(short nIndex, short nProfile, 
                        [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string pStr);
    }
    
    /// <summary>
    /// The delegates are marked ComVisible(false), which keeps them hidden from COM. Each one takes
    /// exactly the parameters of the event method with the matching name.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMTEvents_OnPttEventEventHandler(short nIndex, short btx);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMTEvents_OnBusyEventEventHandler(short nIndex, short bBusy);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMTEvents_OnDisconnectedEventHandler(short nIndex);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMTEvents_OnCharRcvdEventHandler(short nIndex, short bChar);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMTEvents_OnConnectedEventHandler(short nIndex);

    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMTEvents_OnMessageResultEventHandler(short nIndex, int wParam, int lParam, int lResult);
    
    /// <summary>
    /// The delegate keeps the ref parameter, so a handler sees the same by-reference argument that
    /// the interface method declares.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMTEvents_OnNotifyNMMTEventHandler(short nIndex, ref int pNMMT);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMTEvents_OnNotifyXYEventHandler(short nIndex, ref int pXY);
    
    /// <summary>
    /// The delegate keeps the ref short together with size and sampfreq, exactly as OnNotifyFFT
    /// declares them.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMTEvents_OnNotifyFFTEventHandler(short nIndex, ref short pFFT, short size, short sampfreq);
    
    /// <summary>
    /// The BStr MarshalAs attribute is repeated on the delegate so that its string parameter is
    /// declared the same way as in OnGetProfileName.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void _DXMMTEvents_OnGetProfileNameEventHandler(short nIndex, short nProfile, 
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string pStr);
}
