' Declares the ProgressForm class, which has no members here.
Namespace LanbeLor
    Public Class ProgressForm

    End Class
End Namespace
