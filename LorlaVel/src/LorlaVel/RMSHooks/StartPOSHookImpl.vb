' Start-of-POS hook whose Process does no work and always reports True.
Imports System.Web.HttpUtility
Namespace LorlaVel.RMSHooks
Public Class StartPOSHookImpl
    Inherits BaseHookImpl
    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub

    Public Function Process() As Boolean
        Return True
    End Function
End Class
End Namespace
