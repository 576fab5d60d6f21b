' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use.
Imports System.IO
Imports System.Xml.Serialization
Imports LorlaVel.VSFramework.OrderProcessing

Namespace LorlaVel.VSFramework.Base.Utilities
    Public NotInheritable Class XmlUtility
        ''' <summary>Reads the XML file at path as a T.</summary>
        Public Shared Function Deserialize(Of T)(ByVal path As String) As T
            Using reader = File.OpenRead(path)
                Return DirectCast(New XmlSerializer(GetType(T)).Deserialize(reader), T)
            End Using
        End Function
    End Class

    Public NotInheritable Class CustomerUtility
        ''' <summary>First and last name with one space between, leaving out an empty part.</summary>
        Public Shared Function GetFullCustomerName(ByVal customer As Customer) As String
            Return String.Join(" ", {customer.FirstName, customer.LastName}.Where(Function(part) Not String.IsNullOrEmpty(part)))
        End Function
    End Class
End Namespace
