/*
 * Declares the IDispatch-only COM interfaces of the level meter, spectrum and receiver controls
 * and the event interfaces that the button, level, receiver and spectrum controls raise. Because
 * each is InterfaceIsIDispatch, calls go through IDispatch by DispId, so the numbers, not the
 * member order, decide which COM member runs. The event interfaces are the sink contracts whose
 * methods the controls call back, and the delegates in DelegatesAndCoClasses.cs copy their
 * parameter lists. Interfaces flagged FHidden are still callable but are left out of object
 * browsers.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using ComTypes = System.Runtime.InteropServices.ComTypes;

namespace XMMTLib
{
    /// <summary>
    /// FHidden plus FDispatchable: callable only through IDispatch; DispIds start at 6 here, so
    /// Draw, DrawByNMMT, Clear and DrawByNMMR are 6 through 9.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    [Guid("E05FF165-5785-446E-B2E6-6E9E7E324DC1")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DXMMLvl
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        void Draw(short sig, short sq);
        /// <summary>
        /// DrawByNMMT and DrawByNMMR both take a single int by reference; the pointed-to data comes
        /// from the caller's buffer, so the caller must keep it valid for the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        void DrawByNMMT(ref int pNMMT);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(8)]
        void Clear();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(9)]
        void DrawByNMMR(ref int pNMMR);
    }

    /// <summary>
    /// Event sink for the level control; the control invokes these by DispId on any sink attached
    /// to it, and _DXMMLvlEvents_On…EventHandler delegates share these signatures.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [Guid("8973D8D1-D0B0-4E4A-88BC-827E38324558")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DXMMLvlEvents
    {
        /// <summary>
        /// Each mouse event passes level as a short; DispIds 1 to 6 run LMouseDown, LMouseUp,
        /// LMouseMove, then the same for the right button.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void OnLMouseDown(short level);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void OnLMouseUp(short level);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        void OnLMouseMove(short level);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        void OnRMouseDown(short level);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        void OnRMouseUp(short level);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        void OnRMouseMove(short level);
    }

    /// <summary>
    /// Seventeen receiver events numbered 1 to 17 in declaration order;
    /// XMMTLib._DXMMREvents_*EventHandler delegates must keep the same parameter lists, or binding
    /// a handler fails.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [Guid("527A76C5-3C2D-4D68-99EC-B4D2F53CAE74")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DXMMREvents
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void OnConnected();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void OnCharRcvd(short bChar);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        void OnPttEvent(short btx);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        void OnDisconnected(short status);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        void OnNotifyNMMR(ref int pNMMR);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        void OnNotchChanged(short Notch1, short Notch2);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        void OnViewChanged(int codeview);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(8)]
        void OnSwitchChanged(int codeswitch);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(9)]
        void OnFreqChanged(short MarkFreq, short SpaceFreq);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(10)]
        void OnBaudChanged(short baud);
        /// <summary>
        /// FFT data arrives as a short by reference together with size and sampfreq, the same
        /// triple that _DXMMSpec.Draw takes.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(11)]
        void OnNotifyFFT(ref short pFFT, short size, short sampfreq);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(12)]
        void OnNotifyXY(ref int pXY);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(13)]
        void OnRadioFreqChanged(int freq);
        /// <summary>
        /// Radio and COM port names arrive as BSTRs and surface as managed strings.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(14)]
        void OnRadioNameChanged([MarshalAs(UnmanagedType.BStr)] string pStrRadio);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(15)]
        void OnComNameChanged([MarshalAs(UnmanagedType.BStr)] string pStrCom);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(16)]
        void OnFigChanged(short bFig);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(17)]
        void OnTranslateMessage(int wParam, int lParam);
    }

    /// <summary>
    /// Hidden dispatch interface for the receiver control; DispIds here run from 28 to 34, and each
    /// bool result crosses as a COM VARIANT_BOOL by default.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("D721E49E-6EB1-4A51-AD84-61155FCE29B4")]
    public interface _DXMMR
    {
        /// <summary>
        /// This PostMmttyMessage has no nIndex argument, unlike the XMMTClass method of the same
        /// name, and uses DispId 28 rather than 12.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(28)]
        bool PostMmttyMessage(int wParam, int lParam);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(29)]
        bool SetMmttySwitch(int codeswitch);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(30)]
        bool SetMmttyView(int codeview);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(31)]
        bool SetMmttyPTT(short PTT);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(32)]
        bool SendChar(short bChar);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(33)]
        bool SendString([MarshalAs(UnmanagedType.BStr)] string pStr);
        /// <summary>
        /// ReadNMMR returns nothing; its result, if any, can only come back through the ref int
        /// argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(34)]
        void ReadNMMR(ref int pNMMR);
    }

    /// <summary>
    /// Button control events; the first two use DispIds 1 and 2.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [Guid("C3DECF69-C3BC-427C-9CF3-4BE61AAE9EFF")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DXMMBtnEvents
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void OnLButtonClick();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void OnRButtonClick();
        /// <summary>
        /// DispId -601 is the standard stock double-click event ID rather than the next in
        /// sequence, so containers recognise it as the stock DblClick.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-601)]
        void DblClick();
    }

    /// <summary>
    /// Hidden dispatch interface for the spectrum control with DispIds 14 to 17; Draw takes the
    /// same FFT arguments as the receiver's OnNotifyFFT event.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    [Guid("825B17E6-DC7B-40C4-B03B-39793CA9DF06")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DXMMSpec
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(14)]
        void Draw(ref short pFFT, short size, short sampfreq);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(15)]
        void Clear();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(16)]
        void UpdateByNMMT(ref int pNMMT);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(17)]
        void UpdateByNMMR(ref int pNMMR);
    }

    /// <summary>
    /// Spectrum mouse events pass freq, not level, as a short.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("7AE508F5-0E62-491E-B023-214C1B0065E0")]
    public interface _DXMMSpecEvents
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void OnLMouseDown(short freq);
        /// <summary>
        /// Here LMouseMove is DispId 2 and LMouseUp is 3, the reverse of _DXMMLvlEvents, so the two
        /// event interfaces cannot share DispId tables.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void OnLMouseMove(short freq);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        void OnLMouseUp(short freq);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        void OnRMouseDown(short freq);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        void OnRMouseUp(short freq);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        void OnRMouseMove(short freq);
    }
}
