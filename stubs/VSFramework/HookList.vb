' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use.
Namespace LorlaVel.VSFramework
    ''' <summary>The connector's hooks and buttons, one bit each (the same bits as LorlaVel.RMSHooks.HookList).</summary>
    <Flags> Public Enum HookList
        None = 0
        Director = 1
        Discounting = 2
        CustomerView = 4
        GiftCards = 8
        Shipping = 16
        EmailRegistration = 32
        LoyaltyTender = 64
    End Enum
End Namespace
