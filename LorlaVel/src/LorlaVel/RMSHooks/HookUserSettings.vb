' Exposes user-level hook settings as typed Boolean properties over the base Settings store.
' Current creates one shared instance on first access and loads it, so later reads use that loaded
' object. Each getter reads its key with a fallback default and converts the result with CBool,
' and each setter writes back under the same key.
Imports LorlaVel.VSFramework

Namespace LorlaVel.RMSHooks
Public Class HookUserSettings
    Inherits Base.Configuration.Settings

    Private Shared _instance As HookUserSettings = Nothing

    Public Shared ReadOnly Property Current() As HookUserSettings
        Get
            ' The instance is created only once per process, and Load runs before the first caller
            ' gets it back.
            If _instance Is Nothing Then
                _instance = New HookUserSettings
                _instance.Load()
            End If

            Return _instance
        End Get
    End Property

    Public Sub New()
        MyBase.New(Base.Configuration.Settings.Level.User)
    End Sub

    Public Property HookOffline() As Boolean
        Get
            ' The key string must match the one in the setter; otherwise reads fall back to the
            ' default False.
            Return CBool(GetValue("HookOffline", False))
        End Get
        Set(ByVal value As Boolean)
            SetValue("HookOffline", value)
        End Set
    End Property

    Public Property EnableGiftCardSupport() As Boolean
        Get
            ' Defaults to True when the key is absent, as does EnablePOSLoyalty; the other flags
            ' here default to False.
            Return CBool(GetValue("EnableGiftCardSupport", True))
        End Get
        Set(ByVal value As Boolean)
            SetValue("EnableGiftCardSupport", value)
        End Set
    End Property

    Public Property EnableMultipleGiftCards() As Boolean
        Get
            Return CBool(GetValue("EnableMultipleGiftCards", False))
        End Get
        Set(ByVal value As Boolean)
            SetValue("EnableMultipleGiftCards", value)
        End Set
    End Property

    Public Property EnableGiftCardUI() As Boolean
        Get
            Return CBool(GetValue("EnableGiftCardUI", False))
        End Get
        Set(ByVal value As Boolean)
            SetValue("EnableGiftCardUI", value)
        End Set
    End Property

    ''' <summary>
    '''     Returns True if birthdates are to be validated for new customers
    ''' </summary>
    Public Property BirthDateRequired() As Boolean
        Get
            Return CBool(GetValue("BirthDateRequired", False))
        End Get
        Set(ByVal value As Boolean)
            SetValue("BirthDateRequired", value)
        End Set
    End Property

    Public Property EnablePOSLoyalty() As Boolean
        Get
            Return CBool(GetValue("EnablePOSLoyalty", True))
        End Get
        Set(value As Boolean)
            SetValue("EnablePOSLoyalty", value)
        End Set
    End Property

    Public Property MergeOrderWithTransaction() As Boolean
        Get
            Return CBool(GetValue("MergeOrderWithTransaction", False))
        End Get
        Set(value As Boolean)
            SetValue("MergeOrderWithTransaction", value)
        End Set
    End Property
End Class
End Namespace
