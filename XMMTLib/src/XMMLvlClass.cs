/*
 * Declares the managed face of a COM-creatable control class. The runtime creates it through the
 * CLSID in GuidAttribute, and each method is an extern runtime stub whose call is forwarded to the
 * COM object, so no method has a managed body to edit.
 */
namespace XMMTLib
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    [ComImportAttribute()]
    [GuidAttribute("306B30AD-3ABE-4F84-A8B6-323095070635")]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
    [ComSourceInterfacesAttribute("XMMTLib._DXMMLvlEvents\0\0")]
    public class XMMLvlClass : _DXMMLvl, XMMLvl, _DXMMLvlEvents_Event
    {
        
        /// <summary>
        /// DispIdAttribute fixes the dispatch ids 6 to 9 that late-bound callers use for these four
        /// methods, so they have to match the control's type library.
        /// </summary>
        [DispIdAttribute(6)]
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSigAttribute()]
        public virtual extern void Draw(short sig, short sq);
        
        [DispIdAttribute(7)]
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSigAttribute()]
        public virtual extern void DrawByNMMT(ref int pNMMT);
        
        [DispIdAttribute(8)]
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSigAttribute()]
        public virtual extern void Clear();
        
        [DispIdAttribute(9)]
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSigAttribute()]
        public virtual extern void DrawByNMMR(ref int pNMMR);
    }
}
