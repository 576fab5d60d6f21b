' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use: list items that show an entity by its name.
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.VSFramework.Wrappers
    Public Class SubscriberGroupWrapper
        Public ReadOnly Property Group As SubscriberGroup

        Public Sub New(ByVal group As SubscriberGroup)
            Me.Group = group
        End Sub

        Public Overrides Function ToString() As String
            Return Group.Name
        End Function
    End Class
End Namespace
