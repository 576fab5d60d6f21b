' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use: the client of the central service's reference lists.
Imports LorlaVel.VSFramework.Base.Services

Namespace LorlaVel.VSFramework.ReferenceEntityMgmt
    Public Class ReferenceEntityMgmtClient
        Inherits ServiceClient

        ''' <summary>address: the service's base address, e.g. http://127.0.0.1:8731/</summary>
        Public Sub New(ByVal address As String)
            MyBase.New(address, "ReferenceEntityMgmt")
        End Sub

        ''' <summary>Every state, ordered by name. An unknown device key throws ServiceFaultException.</summary>
        Public Function GetAllStates(ByVal deviceKey As String, ByVal entities As State.Entities) As List(Of State)
            Return Value(Of List(Of State))(Post("GetAllStates", New With {deviceKey, entities}), "Result")
        End Function

        ''' <summary>Every country, ordered by name. An unknown device key throws ServiceFaultException.</summary>
        Public Function GetAllCountries(ByVal deviceKey As String, ByVal entities As Country.Entities) As List(Of Country)
            Return Value(Of List(Of Country))(Post("GetAllCountries", New With {deviceKey, entities}), "Result")
        End Function
    End Class

    Public Class State
        Public Enum Entities
            State_DefaultView
        End Enum

        Public Property Id As Integer
        Public Property Code As String
        Public Property Name As String
    End Class

    Public Class Country
        Public Enum Entities
            Country_DefaultView
        End Enum

        Public Property Id As Integer
        Public Property Code As String
        Public Property Name As String
    End Class
End Namespace
