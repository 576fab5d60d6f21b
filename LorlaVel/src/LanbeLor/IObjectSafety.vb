' Declares the COM IObjectSafety interface so managed code can take the get and set calls for
' safety options through IUnknown-based dispatch, where method order must match the vtable.
Option Strict On
Option Explicit On

Namespace LanbeLor

    <System.Runtime.InteropServices.ComImport(), _
    System.Runtime.InteropServices.Guid("CB5BDC81-93C1-11CF-8F20-00805F2CD064"), _
    System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
    Friend Interface IObjectSafety
        ''' <summary>
        ''' PreserveSig returns the raw HRESULT as Integer instead of raising exceptions on failure;
        ''' the ByRef Integers carry supported and enabled option bitmasks.
        ''' </summary>
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)> _
        Function GetInterfaceSafetyOptions(ByRef riid As System.Guid, ByRef pdwSupportedOptions As Integer, _
                                           ByRef pdwEnabledOptions As Integer) As Integer
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)> _
        Function SetInterfaceSafetyOptions(ByRef riid As System.Guid, ByVal dwOptionSetMask As Integer, _
                                           ByVal dwEnabledOptions As Integer) As Integer
    End Interface

End Namespace
