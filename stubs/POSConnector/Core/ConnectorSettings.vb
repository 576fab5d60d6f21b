' Part of the small working replacement for the maker's POS connector library, written for this
' repository from what its callers use.
Imports LorlaVel.VSFramework.Base.Configuration

Namespace LorlaVel.POSConnector.Core
    ''' <summary>
    ''' The register's link to the central service: ConnectorSettings.xml in the machine settings
    ''' folder, keys DeviceKey, ServiceAddress, LoyaltyCustomUrl, LoginDomain, DeviceAccessKey and
    ''' CustomerQuickSetButtons (one serialized button a line). Both addresses default to the
    ''' stand-in service at http://127.0.0.1:8731/.
    ''' </summary>
    Public Class ConnectorSettings
        Inherits Settings

        Public Const DefaultAddress As String = "http://127.0.0.1:8731/"
        Private Shared _current As ConnectorSettings

        Public Sub New()
            MyBase.New(Level.Machine)
        End Sub

        ''' <summary>Read from the file at the first use.</summary>
        Public Shared ReadOnly Property Current As ConnectorSettings
            Get
                If _current Is Nothing Then
                    _current = New ConnectorSettings
                    _current.Load()
                End If
                Return _current
            End Get
        End Property

        ''' <summary>The key that names this register to the service.</summary>
        Public ReadOnly Property DeviceKey As String
            Get
                Return GetValue("DeviceKey", "")
            End Get
        End Property

        ''' <summary>Base address of the service's clients (order processing, reference lists).</summary>
        Public ReadOnly Property ServiceAddress As String
            Get
                Return GetValue("ServiceAddress", DefaultAddress)
            End Get
        End Property

        ''' <summary>Base address of the loyalty REST API.</summary>
        Public ReadOnly Property LoyaltyCustomUrl As String
            Get
                Return GetValue("LoyaltyCustomUrl", DefaultAddress)
            End Get
        End Property

        Public ReadOnly Property LoginDomain As String
            Get
                Return GetValue("LoginDomain", "")
            End Get
        End Property

        Public ReadOnly Property DeviceAccessKey As String
            Get
                Return GetValue("DeviceAccessKey", "")
            End Get
        End Property

        ''' <summary>The e-mail sign-up's quick-set buttons, each as its serialized text.</summary>
        Public ReadOnly Property CustomerQuickSetButtons As List(Of String)
            Get
                Return CStr(GetValue("CustomerQuickSetButtons", "")).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList()
            End Get
        End Property
    End Class
End Namespace
