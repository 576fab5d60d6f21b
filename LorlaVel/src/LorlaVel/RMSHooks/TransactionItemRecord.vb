' Declares an empty public class with no members or behavior.
Namespace LorlaVel.RMSHooks
Public Class TransactionItemRecord
End Class
End Namespace
