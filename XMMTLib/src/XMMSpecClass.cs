/*
 * Declares a third COM-creatable control class, whose four extern runtime-stub methods are
 * forwarded to the COM object, plus a small enum of notification codes.
 */
namespace XMMTLib
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    [ComImportAttribute()]
    [GuidAttribute("9614C387-73AA-4A07-8FC6-7C407DAB017C")]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
    [ComSourceInterfacesAttribute("XMMTLib._DXMMSpecEvents\0\0")]
    public class XMMSpecClass : _DXMMSpec, XMMSpec, _DXMMSpecEvents_Event
    {
        
        /// <summary>
        /// pFFT is passed by reference, so the COM side receives the location of the caller's short
        /// rather than its value. size and sampfreq are plain shorts.
        /// </summary>
        [DispIdAttribute(14)]
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSigAttribute()]
        public virtual extern void Draw(ref short pFFT, short size, short sampfreq);
        
        [DispIdAttribute(15)]
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSigAttribute()]
        public virtual extern void Clear();
        
        [DispIdAttribute(16)]
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSigAttribute()]
        public virtual extern void UpdateByNMMT(ref int pNMMT);
        
        [DispIdAttribute(17)]
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSigAttribute()]
        public virtual extern void UpdateByNMMR(ref int pNMMR);
    }
    
    /// <summary>
    /// MMT_SETNOTIFY values 1, 2 and 4 are distinct single bits, so ORing any of them gives a
    /// unique result; for example, 1 | 4 is 5.
    /// </summary>
    public enum MMT_SETNOTIFY
    {
        
        ntNOTIFY = 1,
        
        ntNOTIFYFFT = 2,
        
        ntNOTIFYXY = 4,
    }
}
