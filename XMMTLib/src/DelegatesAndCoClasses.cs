/*
 * Declares the managed side of a COM ActiveX control library: one delegate per event of the
 * button, level, receiver and spectrum controls, plus three creatable control classes whose
 * members have no managed body. Each delegate has the same parameter list as the method of the
 * same name on the matching events interface in DispatchInterfaces.cs, so a handler can be bound
 * to that event. The classes list the COM interfaces they implement and name their events
 * interface through ComSourceInterfaces. Every class member is an extern InternalCall, so the
 * runtime forwards each call to the underlying COM object by its DispId.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using ComTypes = System.Runtime.InteropServices.ComTypes;

namespace XMMTLib
{
    /// <summary>
    /// ComVisible(false) keeps these delegates out of any type library exported from this assembly;
    /// they exist only for managed callers wiring up handlers, and their parameters must stay in
    /// step with the events interface methods they mirror.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DXMMBtnEvents_OnLButtonClickEventHandler();

    [ComVisible(false)]
    public delegate void _DXMMBtnEvents_OnRButtonClickEventHandler();

    [ComVisible(false)]
    public delegate void _DXMMBtnEvents_DblClickEventHandler();

    [ComVisible(false)]
    public delegate void _DXMMLvlEvents_OnLMouseDownEventHandler(short level);

    [ComVisible(false)]
    public delegate void _DXMMLvlEvents_OnLMouseUpEventHandler(short level);

    [ComVisible(false)]
    public delegate void _DXMMLvlEvents_OnLMouseMoveEventHandler(short level);

    [ComVisible(false)]
    public delegate void _DXMMLvlEvents_OnRMouseDownEventHandler(short level);

    [ComVisible(false)]
    public delegate void _DXMMLvlEvents_OnRMouseUpEventHandler(short level);

    [ComVisible(false)]
    public delegate void _DXMMLvlEvents_OnRMouseMoveEventHandler(short level);

    [ComVisible(false)]
    public delegate void _DXMMREvents_OnConnectedEventHandler();

    [ComVisible(false)]
    public delegate void _DXMMREvents_OnCharRcvdEventHandler(short bChar);

    [ComVisible(false)]
    public delegate void _DXMMREvents_OnPttEventEventHandler(short btx);

    [ComVisible(false)]
    public delegate void _DXMMREvents_OnDisconnectedEventHandler(short status);

    /// <summary>
    /// The ref int parameter matches _DXMMREvents.OnNotifyNMMR exactly; changing it to int or out
    /// would break the match with the event method it mirrors.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DXMMREvents_OnNotifyNMMREventHandler(ref int pNMMR);

    [ComVisible(false)]
    public delegate void _DXMMREvents_OnNotchChangedEventHandler(short Notch1, short Notch2);

    [ComVisible(false)]
    public delegate void _DXMMREvents_OnViewChangedEventHandler(int codeview);

    [ComVisible(false)]
    public delegate void _DXMMREvents_OnSwitchChangedEventHandler(int codeswitch);

    [ComVisible(false)]
    public delegate void _DXMMREvents_OnFreqChangedEventHandler(short MarkFreq, short SpaceFreq);

    [ComVisible(false)]
    public delegate void _DXMMREvents_OnBaudChangedEventHandler(short baud);

    /// <summary>
    /// Parameters follow _DXMMREvents.OnNotifyFFT in the same order: the FFT data by reference,
    /// then size and sampfreq as plain shorts.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DXMMREvents_OnNotifyFFTEventHandler(ref short pFFT, short size, short sampfreq);

    [ComVisible(false)]
    public delegate void _DXMMREvents_OnNotifyXYEventHandler(ref int pXY);

    [ComVisible(false)]
    public delegate void _DXMMREvents_OnRadioFreqChangedEventHandler(int freq);

    /// <summary>
    /// MarshalAs BStr makes the string cross the COM boundary as a BSTR, the same form the events
    /// interface declares for this argument.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DXMMREvents_OnRadioNameChangedEventHandler([MarshalAs(UnmanagedType.BStr)] string pStrRadio);

    [ComVisible(false)]
    public delegate void _DXMMREvents_OnComNameChangedEventHandler([MarshalAs(UnmanagedType.BStr)] string pStrCom);

    [ComVisible(false)]
    public delegate void _DXMMREvents_OnFigChangedEventHandler(short bFig);

    [ComVisible(false)]
    public delegate void _DXMMREvents_OnTranslateMessageEventHandler(int wParam, int lParam);

    [ComVisible(false)]
    public delegate void _DXMMSpecEvents_OnLMouseDownEventHandler(short freq);

    [ComVisible(false)]
    public delegate void _DXMMSpecEvents_OnLMouseMoveEventHandler(short freq);

    [ComVisible(false)]
    public delegate void _DXMMSpecEvents_OnLMouseUpEventHandler(short freq);

    [ComVisible(false)]
    public delegate void _DXMMSpecEvents_OnRMouseDownEventHandler(short freq);

    [ComVisible(false)]
    public delegate void _DXMMSpecEvents_OnRMouseUpEventHandler(short freq);

    [ComVisible(false)]
    public delegate void _DXMMSpecEvents_OnRMouseMoveEventHandler(short freq);

    /// <summary>
    /// ComImport with this Guid binds the class to a registered COM class instead of a managed
    /// implementation; FCanCreate and FControl mark it as a creatable control, and ClassInterface
    /// None means members are reached only through the listed interfaces. The ComSourceInterfaces
    /// string is a null-separated list ending in a double null, naming the events interface by full
    /// type name.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl), Guid("68ED648D-FF56-43FB-BEE9-EE9083058B8A"), ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("XMMTLib._DXMMWaterEvents\0\0")]
    public class XMMWaterClass : _DXMMWater, XMMWater, _DXMMWaterEvents_Event
    {
        /// <summary>
        /// PreserveSig with InternalCall and extern means there is no managed body; the runtime
        /// dispatches the call to the COM object using DispId 6, so the number must match the one
        /// the control exposes.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        public virtual extern void Draw(ref short pFFT, short size, short sampfreq);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        public virtual extern void Clear();
    }

    /// <summary>
    /// Same pattern as XMMWaterClass, but Draw here is DispId 7 and Clear 8, one higher than the
    /// water class, so DispIds cannot be copied between these classes.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl), Guid("964DCB7F-A8E7-407F-A689-26696BC18478"), ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("XMMTLib._DXMMXYEvents\0\0")]
    public class XMMXYClass : _DXMMXY, XMMXY, _DXMMXYEvents_Event
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        public virtual extern void Draw(ref int pXY);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(8)]
        public virtual extern void Clear();
    }

    /// <summary>
    /// The ComSourceInterfaces string must keep its trailing double null; without that terminator
    /// the runtime cannot read the event interface list.
    /// </summary>
    [ComImport, ComSourceInterfaces("XMMTLib._DXMMTEvents\0\0"), TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl), Guid("9AE88AC4-3C6D-41BA-B116-84792514E438"), ClassInterface(ClassInterfaceType.None)]
    public class XMMTClass : _DXMMT, XMMT, _DXMMTEvents_Event
    {
        /// <summary>
        /// Listen is the only member of this class without an nIndex argument; every other call
        /// below takes nIndex as its first parameter.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        public virtual extern bool Listen();

        /// <summary>
        /// Unlike _DXMMR.SendChar, which takes only the character, this overload also takes nIndex;
        /// both bChar and nIndex are shorts on the COM side.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(8)]
        public virtual extern bool SendChar(short nIndex, short bChar);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(9)]
        public virtual extern bool SendCode(short nIndex, short bCode);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(10)]
        public virtual extern void SetBusy(short nIndex, short bBusy);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(11)]
        public virtual extern bool SendMmttyMessage(short nIndex, int wParam, int lParam);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(12)]
        public virtual extern bool PostMmttyMessage(short nIndex, int wParam, int lParam);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(13)]
        public virtual extern bool WriteMmttyTxw(short nIndex, [MarshalAs(UnmanagedType.BStr)] string pStr);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(14)]
        public virtual extern bool SetNotify(short nIndex, short bNotify);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(15)]
        public virtual extern bool IsConnected(short nIndex);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(16)]
        public virtual extern void Disconnect(short nIndex);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(17)]
        public virtual extern bool IsBusy(short nIndex);

        /// <summary>
        /// SendString here takes an explicit nLen alongside the BSTR, whereas _DXMMR.SendString
        /// takes the string alone.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(18)]
        public virtual extern bool SendString(short nIndex, [MarshalAs(UnmanagedType.BStr)] string pStr, short nLen);

        /// <summary>
        /// The return attribute makes the COM BSTR result arrive as a managed string.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(19)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetAddress(short nIndex);

        /// <summary>
        /// Same DispId family as PostMmttyMessage, but the second payload is a BSTR instead of an
        /// int lParam.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(20)]
        public virtual extern bool PostMmttyMessageAsString(short nIndex, int wParam, [MarshalAs(UnmanagedType.BStr)] string pStr);
    }
}
