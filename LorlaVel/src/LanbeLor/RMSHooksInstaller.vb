Imports System.ComponentModel
Imports System.Configuration.Install

Namespace LanbeLor
''' <summary>
''' Runs during post-install. Installs RMS Hooks.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False), RunInstaller(True)> _
Public Class RMSHooksInstaller
    Inherits System.Configuration.Install.Installer

    Private components As System.ComponentModel.IContainer


    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then

            If Not (components Is Nothing) Then
                components.Dispose()
            End If

        End If

        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer 
    'It can be modified using the Component Designer 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub


    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub


    Public Overrides Sub Install(ByVal stateSaver As IDictionary)
        ' Order matters: the base installer runs first, then the module is installed with the
        ' setup's context parameters, then the core hooks are set.
        MyBase.Install(stateSaver)

        Dim newModule As HookAdmin = New HookAdmin
        newModule.InstallModule("RMSClient_update*", MyBase.Context.Parameters)
        HookAdmin.SetCoreHooks()
    End Sub

    Public Overrides Sub Rollback(ByVal savedState As IDictionary)
        MyBase.Rollback(savedState)
        ' Core hooks are removed before the module, the reverse of Install. Each step has its own
        ' Try, so a failure in one still lets the other run. Errors are swallowed so rollback
        ' cannot fail the setup.
        Try
            HookAdmin.RemoveCoreHooks()
        Catch
        End Try
        Try
            Dim newModule As HookAdmin = New HookAdmin
            newModule.UnInstallModule()
        Catch
        End Try
    End Sub

    Public Overrides Sub Uninstall(ByVal savedState As IDictionary)
        MyBase.Uninstall(savedState)
        Try
            ' Same order and error handling as Rollback.
            HookAdmin.RemoveCoreHooks()
        Catch
        End Try
        Try
            Dim newModule As HookAdmin = New HookAdmin
            newModule.UnInstallModule()
        Catch
        End Try
    End Sub

End Class
End Namespace
