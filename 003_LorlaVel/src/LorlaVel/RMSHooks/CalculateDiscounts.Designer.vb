Namespace LorlaVel.RMSHooks
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalculateDiscounts
    Inherits System.Windows.Forms.Form

End Class
End Namespace
