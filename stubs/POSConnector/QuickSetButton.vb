' Part of the small working replacement for the maker's POS connector library, written for this
' repository from what its callers use.
Namespace LorlaVel.POSConnector
    ''' <summary>A button of the e-mail sign-up that loads a set customer; serialized as "text|account number".</summary>
    Public Class QuickSetButton
        Public Property ButtonText As String
        Public Property AccountNumber As String

        Public Shared Function Deserialize(ByVal text As String) As QuickSetButton
            Dim parts = text.Split("|"c)
            Return New QuickSetButton With {.ButtonText = parts(0), .AccountNumber = If(parts.Length > 1, parts(1), "")}
        End Function
    End Class
End Namespace
