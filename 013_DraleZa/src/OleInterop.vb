' COM interfaces (Windows OLE and URL-security) that TTHTMLEditor implements or calls on the web browser control.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

''' <summary>
''' Calls are matched to the native interface by slot order, not by name. Declaring only
''' SetClientSite is therefore enough to call it, because it is the first method after the IUnknown
''' ones. Any member added here must keep the native order.
''' </summary>
<ComImport(), Guid("00000112-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Public Interface iOLEObject
    <PreserveSig()> Function SetClientSite(ByVal pClientSite As iOLEClientSite) As Integer
End Interface

''' <summary>
''' The six methods follow the native slot order. PreserveSig means each Integer result is the
''' HRESULT itself: an implementer returns a code instead of throwing, and a caller gets the code
''' instead of an exception.
''' </summary>
<ComImport(), Guid("00000118-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Public Interface iOLEClientSite
    <PreserveSig()> Function SaveObject() As Integer
    <PreserveSig()> Function GetMoniker(ByVal dwAssign As UInteger, ByVal dwWhichMoniker As UInteger, ByVal ppmk As IMoniker) As Integer
    <PreserveSig()> Function GetContainer(ByVal ppContainer As iOLEContainer) As Integer
    <PreserveSig()> Function ShowObject() As Integer
    <PreserveSig()> Function OnShowWindow(ByVal fShow As Integer) As Integer
    <PreserveSig()> Function RequestNewObjectLayout() As Integer
End Interface

''' <summary>
''' No members are declared. The type exists only so GetContainer can take a parameter of the
''' matching COM interface.
''' </summary>
<ComImport(), Guid("0000011B-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Public Interface iOLEContainer
End Interface

''' <summary>
''' QueryService returns its HRESULT as a plain 32-bit integer. The found interface comes back as a
''' raw pointer in ppvObject, which the caller has to turn into an object itself.
''' </summary>
<ComImport(), Guid("6d5140c1-7436-11ce-8034-00aa006009fa"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Public Interface IServiceProvider
    <PreserveSig()> Function QueryService(ByRef guidService As Guid, ByRef riid As Guid, ByRef ppvObject As IntPtr) As <MarshalAs(UnmanagedType.I4)> Integer
End Interface

''' <summary>
''' The order of these eight methods must stay as declared, because calls are dispatched by slot.
''' With PreserveSig each result is the raw HRESULT, so the implementing side decides per call which
''' code to hand back.
''' </summary>
<ComImport(), Guid("79eac9ee-baf9-11ce-8c82-00aa004ba90b"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Public Interface IInternetSecurityManager
    <PreserveSig()> Function SetSiteSecurity(ByVal pSite As IntPtr) As Integer
    <PreserveSig()> Function GetSiteSecurity(ByVal pSite As IntPtr) As Integer
    <PreserveSig()> Function MapUrlToZone(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszUrl As String, ByVal pdwZone As UInteger, ByVal dwFlags As UInteger) As Integer
    <PreserveSig()> Function GetSecurityId(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszUrl As String, ByVal pbSecurityId As IntPtr, ByRef pcbSecurityID As UInteger, ByRef dwReserved As UInteger) As Integer
    <PreserveSig()> Function ProcessUrlAction(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszUrl As String, ByVal dwAction As UInteger, ByVal pPolicy As IntPtr, ByVal cbPolicy As UInteger, ByVal pContext As IntPtr, ByVal cbContext As UInteger, ByVal dwFlags As UInteger, ByVal dwReserved As UInteger) As Integer
    <PreserveSig()> Function QueryCustomPolicy(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwszUrl As String, ByRef guidKey As Guid, ByVal ppPolicy As IntPtr, ByVal pcbPolicy As UInteger, ByVal pContext As IntPtr, ByVal cbContext As UInteger, ByVal dwReserved As UInteger) As Integer
    <PreserveSig()> Function SetZoneMapping(ByVal dwZone As UInteger, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpszPattern As String, ByVal dwFlags As UInteger) As Integer
    <PreserveSig()> Function GetZoneMapping(ByVal dwZone As UInteger, ByVal ppenumString As IEnumString, ByVal dwFlags As UInteger) As Integer
End Interface

''' <summary>
''' ALLOW is the zero policy value, the one that lets a URL action go ahead when it is written to
''' the policy buffer of ProcessUrlAction.
''' </summary>
Public Enum URLPOLICY As Integer
    ALLOW = 0
End Enum

Namespace mshtml
    ''' <summary>
    ''' As an IDispatch interface its members are called by name at run time. Declaring only the
    ''' text property is therefore enough to read or replace a script element's source.
    ''' </summary>
    <ComImport(), Guid("3050f28b-98b5-11cf-bb82-00aa00bdce0b"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)>
    Public Interface IHTMLScriptElement
        Property text As String
    End Interface
End Namespace
