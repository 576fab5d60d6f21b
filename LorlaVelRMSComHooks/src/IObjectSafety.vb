' Declares an IUnknown-based COM interface through which a host reads and sets a component's
' supported and enabled safety options per interface ID.
Imports System.Runtime.InteropServices

<ComImport(), _
Guid("CB5BDC81-93C1-11CF-8F20-00805F2CD064"), _
InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Friend Interface IObjectSafety
    ''' <summary>
    ''' PreserveSig returns the raw HRESULT as Int32 instead of throwing; declaration order fixes
    ''' the vtable slots, so these methods must keep their order.
    ''' </summary>
    <PreserveSig()> _
   Function GetInterfaceSafetyOptions( _
      ByRef riid As Guid, _
      ByRef pdwSupportedOptions As Int32, _
      ByRef pdwEnabledOptions As Int32) _
         As Int32

    <PreserveSig()> _
   Function SetInterfaceSafetyOptions( _
      ByRef riid As Guid, _
      ByVal dwOptionSetMask As Int32, _
      ByVal dwEnabledOptions As Int32) _
         As Int32
End Interface
