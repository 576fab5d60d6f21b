' Lets a COM or scripting host read and configure a status display whose logic lives in the hook
' library. Each member finds its counterpart by name on the stored implementation through
' InvokeMember, so names and signatures are checked only at run time. The class also answers
' IObjectSafety queries by reporting the untrusted-caller and untrusted-data options as both
' supported and enabled, whatever interface is asked about.
Imports System.Runtime.InteropServices
Imports System.Reflection

''' <summary>
''' Status panel object that forwards every member by reflection to a single GARLAVEXStatusWindowImpl
''' built once per instance, so a CustomerId that is set persists across calls.
''' </summary>
<ComVisible(True), Guid("047324A4-A2AA-4CDE-B9CF-79B16E35B5E1"), ProgId("LorlaVel.RMSComHooks.EVTStatusWindow")> _
Public Class EVTStatusWindow
    Implements IObjectSafety

    Private statusImpl As Object

    Const INTERFACESAFE_FOR_UNTRUSTED_CALLER As Integer = 1
    Const INTERFACESAFE_FOR_UNTRUSTED_DATA As Integer = 2
    Const S_OK As Integer = 0

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub New()
        ' This uses the public parameterless constructor. If the type name is not found,
        ' CreateInstance returns Nothing, and later members then fail when they call GetType.
        Me.statusImpl = RMSHookAssembly.GetHookAssembly.CreateInstance("LorlaVel.RMSHooks.GARLAVEXStatusWindowImpl")
    End Sub

    Public Property CustomerId() As Integer
        <System.Diagnostics.DebuggerStepThrough()> Get
            Dim objectValue As Object = Me.statusImpl.GetType().InvokeMember("CustomerId", BindingFlags.GetProperty, Nothing, Me.statusImpl, Nothing)
            ' A Nothing result reads as 0 instead of failing the conversion.
            If objectValue Is Nothing Then
                Return 0
            Else
                Return CType(objectValue, Integer)
            End If
        End Get
        <System.Diagnostics.DebuggerStepThrough()> Set(ByVal Value As Integer)
            Me.statusImpl.GetType().InvokeMember("CustomerId", BindingFlags.SetProperty, Nothing, Me.statusImpl, New Object() {Value})
        End Set
    End Property

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub SetClientParameter(ByVal parameterName As String, ByVal parameterValue As Object)
        Me.statusImpl.GetType().InvokeMember("SetClientParameter", BindingFlags.InvokeMethod, Nothing, Me.statusImpl, New Object() {parameterName, parameterValue})
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Function GetStatusHTML() As String
        ' The returned Object is converted to String on assignment.
        Dim html As String = Me.statusImpl.GetType().InvokeMember("GetStatusHTML", BindingFlags.InvokeMethod, Nothing, Me.statusImpl, New Object() {})

        Return html
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Function GetInterfaceSafetyOptions(ByRef riid As System.Guid, ByRef pdwSupportedOptions As Integer, ByRef pdwEnabledOptions As Integer) As Integer Implements IObjectSafety.GetInterfaceSafetyOptions
        ' Both flags are reported here: 1 Or 2 gives 3, for supported and enabled alike.
        pdwSupportedOptions = INTERFACESAFE_FOR_UNTRUSTED_CALLER Or INTERFACESAFE_FOR_UNTRUSTED_DATA
        pdwEnabledOptions = INTERFACESAFE_FOR_UNTRUSTED_CALLER Or INTERFACESAFE_FOR_UNTRUSTED_DATA
        Return S_OK
    End Function

    ''' <summary>
    ''' The requested mask and options are accepted without being checked or stored.
    ''' </summary>
    Public Function SetInterfaceSafetyOptions(ByRef riid As System.Guid, ByVal dwOptionSetMask As Integer, ByVal dwEnabledOptions As Integer) As Integer Implements IObjectSafety.SetInterfaceSafetyOptions
        Return S_OK
    End Function

End Class
