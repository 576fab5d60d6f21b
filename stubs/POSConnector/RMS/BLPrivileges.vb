' Part of the small working replacement for the maker's POS connector library, written for this
' repository from what its callers use.
Namespace LorlaVel.RMSHooks.POSC
    ''' <summary>The connector's own cashier privileges, as the POS cashier's HasPrivilege takes them.</summary>
    Public Enum BLPrivilegesEnum
        GiftCardActivate = 20
        GiftCardAddBalance = 21
    End Enum
End Namespace
