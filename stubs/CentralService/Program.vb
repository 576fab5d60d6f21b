' Stand-in for the maker's central service, written for this repository (see README, "Stand-ins").
Namespace CentralService
    Public Module Program
        Function Main(ByVal args As String()) As Integer
            Return 0
        End Function
    End Module
End Namespace
