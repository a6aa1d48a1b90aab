namespace XMMTLib
{
    using System.Runtime.InteropServices;

    // The coclass interfaces, as the type library importer makes them: each carries the Guid of the
    // control's dispatch interface and names its class, so "new XMMR()" creates XMMRClass.
    [ComImport, Guid("E05FF165-5785-446E-B2E6-6E9E7E324DC1"), CoClass(typeof(XMMLvlClass))]
    public interface XMMLvl : _DXMMLvl, _DXMMLvlEvents_Event { }

    [ComImport, Guid("D721E49E-6EB1-4A51-AD84-61155FCE29B4"), CoClass(typeof(XMMRClass))]
    public interface XMMR : _DXMMR, _DXMMREvents_Event { }

    [ComImport, Guid("825B17E6-DC7B-40C4-B03B-39793CA9DF06"), CoClass(typeof(XMMSpecClass))]
    public interface XMMSpec : _DXMMSpec, _DXMMSpecEvents_Event { }

    [ComImport, Guid("D38B08E1-B3A1-4FFD-9EC3-8130FBAD3593"), CoClass(typeof(XMMTClass))]
    public interface XMMT : _DXMMT, _DXMMTEvents_Event { }

    [ComImport, Guid("EEBEEE03-7B8C-4817-A28B-6085445F80B0"), CoClass(typeof(XMMWaterClass))]
    public interface XMMWater : _DXMMWater, _DXMMWaterEvents_Event { }

    [ComImport, Guid("BFF74B5E-A2D0-4865-823E-0F91CA52EA7A"), CoClass(typeof(XMMXYClass))]
    public interface XMMXY : _DXMMXY, _DXMMXYEvents_Event { }

    // The event interfaces of the classes. They declare no members: the classes raise no events of
    // their own, and each _EventProvider (which the importer pairs with one) defines its own.
    [ComVisible(false)] public interface _DXMMLvlEvents_Event { }
    [ComVisible(false)] public interface _DXMMREvents_Event { }
    [ComVisible(false)] public interface _DXMMSpecEvents_Event { }
    [ComVisible(false)] public interface _DXMMTEvents_Event { }
    [ComVisible(false)] public interface _DXMMWaterEvents_Event { }
    [ComVisible(false)] public interface _DXMMXYEvents_Event { }
    [ComVisible(false)] public interface _DXMMBtnEvents_Event { }
}
