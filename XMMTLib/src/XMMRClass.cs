/*
 * Declares a COM-creatable control class and two enums of integer codes. The class's methods are
 * extern runtime stubs forwarded to the COM object. Six of its seven methods send data or settings
 * and return a bool from the COM side, and ReadNMMR takes a caller's int by reference.
 * PreserveSigAttribute tells interop to keep each signature as declared, so the declared return
 * type is what comes back to the caller.
 */
namespace XMMTLib
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    /// <summary>
    /// ComSourceInterfacesAttribute names the event interface as a null-delimited list ended by a
    /// double null, which is the format the attribute expects. This ties XMMRClass to its events.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("DC25FBE7-50BA-469E-8A5D-4FA3488D6E0C")]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
    [ComSourceInterfacesAttribute("XMMTLib._DXMMREvents\0\0")]
    public class XMMRClass : _DXMMR, XMMR, _DXMMREvents_Event
    {
        
        /// <summary>
        /// PostMmttyMessage takes two raw ints with no enum type, so nothing in the signature
        /// limits which values reach the COM side.
        /// </summary>
        [DispIdAttribute(28)]
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSigAttribute()]
        public virtual extern bool PostMmttyMessage(int wParam, int lParam);
        
        [DispIdAttribute(29)]
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSigAttribute()]
        public virtual extern bool SetMmttySwitch(int codeswitch);
        
        [DispIdAttribute(30)]
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSigAttribute()]
        public virtual extern bool SetMmttyView(int codeview);
        
        [DispIdAttribute(31)]
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSigAttribute()]
        public virtual extern bool SetMmttyPTT(short PTT);
        
        [DispIdAttribute(32)]
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSigAttribute()]
        public virtual extern bool SendChar(short bChar);
        
        /// <summary>
        /// MarshalAs(UnmanagedType.BStr) makes interop pass the managed string as a BSTR, the
        /// length-prefixed COM string type.
        /// </summary>
        [DispIdAttribute(33)]
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSigAttribute()]
        public virtual extern bool SendString([MarshalAs(UnmanagedType.BStr)] string pStr);
        
        [DispIdAttribute(34)]
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSigAttribute()]
        public virtual extern void ReadNMMR(ref int pNMMR);
    }
    
    /// <summary>
    /// MMR_NMMR runs without gaps from 0 to 11. It is shorter than MMT_NMMT, and members with
    /// matching names sit at different values: xr_baud is 8 while xt_baud is 9.
    /// </summary>
    public enum MMR_NMMR
    {
        
        xr_markfreq = 0,
        
        xr_spacefreq = 1,
        
        xr_siglevel = 2,
        
        xr_sqlevel = 3,
        
        xr_codeswitch = 4,
        
        xr_codeview = 5,
        
        xr_notch1 = 6,
        
        xr_notch2 = 7,
        
        xr_baud = 8,
        
        xr_fig = 9,
        
        xr_radiofreq = 10,
        
        xr_Reserved = 11,
    }
    
    /// <summary>
    /// MMR_MSG has two blocks without internal gaps: RXM_ codes from 0 to 30 and TXM_ codes from
    /// 32768 to 32789, with 31 unused. 32768 is 0x8000, so every TXM_ value has bit 15 set and no
    /// RXM_ value does.
    /// </summary>
    public enum MMR_MSG
    {
        
        RXM_HANDLE = 0,
        
        RXM_REQHANDLE = 1,
        
        RXM_EXIT = 2,
        
        RXM_PTT = 3,
        
        RXM_CHAR = 4,
        
        RXM_WINPOS = 5,
        
        RXM_WIDTH = 6,
        
        RXM_REQPARA = 7,
        
        RXM_SETBAUD = 8,
        
        RXM_SETMARK = 9,
        
        RXM_SETSPACE = 10,
        
        RXM_SETSWITCH = 11,
        
        RXM_SETHAM = 12,
        
        RXM_SHOWSETUP = 13,
        
        RXM_SETVIEW = 14,
        
        RXM_SETSQLVL = 15,
        
        RXM_SHOW = 16,
        
        RXM_SETFIG = 17,
        
        RXM_SETRESO = 18,
        
        RXM_SETLPF = 19,
        
        RXM_SETTXDELAY = 20,
        
        RXM_UPDATECOM = 21,
        
        RXM_SUSPEND = 22,
        
        RXM_NOTCH = 23,
        
        RXM_PROFILE = 24,
        
        RXM_TIMER = 25,
        
        RXM_ENBFOCUS = 26,
        
        RXM_SETDEFFREQ = 27,
        
        RXM_SETLENGTH = 28,
        
        RXM_ENBSHARED = 29,
        
        RXM_PTTFSK = 30,
        
        TXM_HANDLE = 32768,
        
        TXM_REQHANDLE = 32769,
        
        TXM_START = 32770,
        
        TXM_CHAR = 32771,
        
        TXM_PTTEVENT = 32772,
        
        TXM_HEIGHT = 32773,
        
        TXM_BAUD = 32774,
        
        TXM_MARK = 32775,
        
        TXM_SPACE = 32776,
        
        TXM_SWITCH = 32777,
        
        TXM_VIEW = 32778,
        
        TXM_LEVEL = 32779,
        
        TXM_FIGEVENT = 32780,
        
        TXM_RESO = 32781,
        
        TXM_LPF = 32782,
        
        TXM_THREAD = 32783,
        
        TXM_PROFILE = 32784,
        
        TXM_NOTCH = 32785,
        
        TXM_DEFSHIFT = 32786,
        
        TXM_RADIOFREQ = 32787,
        
        TXM_SHOWSETUP = 32788,
        
        TXM_SHOWPROFILE = 32789,
    }
}
