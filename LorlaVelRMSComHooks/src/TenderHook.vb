Imports System.Runtime.InteropServices


<ProgId("LorlaVel.RMSComHooks.TenderHook")> _
<Guid("332C2CBB-AAE2-408b-917A-8AA13EDD59A7"), ComVisible(True)> _
Public Class TenderHook

    ''' <summary>
    ''' This method is called by the Back Office to process a hook
    ''' </summary>
    ''' <param name="Session">A RMSSession object (in RMS_BusObjects) in its live phase</param>
    ''' <returns>Returns true if hook process suceeded, false if it did not</returns>
    Public Function Process(ByVal session As Object) As Boolean
       
        Dim args As Object()
        Dim hookInstance As Object

        args = New Object() {session}

        ' Case-sensitive lookup; the implementation needs a constructor accepting the single
        ' session argument.
        hookInstance = RMSHookAssembly.GetHookAssembly.CreateInstance("LorlaVel.RMSHooks.TenderHookImpl", False, Reflection.BindingFlags.CreateInstance, Nothing, args, Nothing, Nothing)

        ' Late-bound call: the implementation's parameterless Process result becomes this Boolean.
        Return hookInstance.Process()
    End Function

End Class
