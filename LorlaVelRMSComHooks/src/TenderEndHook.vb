Imports System.Runtime.InteropServices


<Guid("8ADE852E-0846-4fae-B82F-401C46F070D6"), ComVisible(True), ProgId("LorlaVel.RMSComHooks.TenderEndHook")> _
Public Class TenderEndHook
    ''' <summary>
    ''' This method is called by the Back Office to process a hook
    ''' </summary>
    ''' <param name="session">A RMSSession object (in RMS_BusObjects) in its live phase</param>
    ''' <returns>Returrns true if hook process suceeded, false if it did not</returns>
    Public Function Process(ByVal session As Object) As Boolean
        Dim args As Object()
        Dim hookInstance As Object

        args = New Object() {session}

        ' The type name is matched case-sensitively, and the one-element args array picks the
        ' implementation constructor that takes the session.
        hookInstance = RMSHookAssembly.GetHookAssembly.CreateInstance("LorlaVel.RMSHooks.TenderEndHookImpl", False, Reflection.BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing)

        ' Process is resolved late-bound at run time.
        Return hookInstance.Process()
    End Function

End Class
