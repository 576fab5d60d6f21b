' Flag values, each a distinct power of two, so hooks combine with Or.
Namespace LorlaVel.RMSHooks
<Flags()> Public Enum HookList
    None = 0
    Director = 2 ^ 0
    Discounting = 2 ^ 1
    CustomerView = 2 ^ 2
    GiftCards = 2 ^ 3
    Shipping = 2 ^ 4
    EmailRegistration = 2 ^ 5
    LoyaltyTender = 2 ^ 6
End Enum
End Namespace
