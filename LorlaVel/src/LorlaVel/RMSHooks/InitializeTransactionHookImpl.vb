' Runs when RMS starts a transaction. It resets the per-transaction info, applies Windows visual
' styles once per process, checks the database version, registers the connector for loyalty
' processing and, when settings ask for it, opens the customer search. Process always returns
' True; errors are logged and shown rather than passed to RMS.
Imports System.Windows.Forms
Imports LorlaVel.POSConnector
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS.RMSHelpers
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.Logging

Namespace LorlaVel.RMSHooks
Public Class InitializeTransactionHookImpl
    Inherits BaseHookImpl

    ''' <summary>
    ''' Shared, so the visual-style setup is attempted only on the first call in the process,
    ''' whether or not it succeeds.
    ''' </summary>
    Private Shared firstCall As Boolean = True

    Public Sub New(ByVal session As Object)
        MyBase.New(session)
    End Sub

    ''' <summary>
    ''' 	Processes the hook
    ''' </summary>
    ''' <returns> Returns whether to halt further processing of the hook </returns>
    Public Function Process() As Boolean

        ' Initialize the transaction-level data so we aren't working with orphaned data
        InitializeTransInfo()

        ' InitializeTransInfo has already run. When the previous call opened the customer search
        ' and set this flag, this call clears it and returns before any other step.
        If HookUtils.CompletingTransaction Then
            HookUtils.CompletingTransaction = False
            Return True
        End If

        Try
            Dim startTime As DateTime = DateTime.Now

            If firstCall Then
                Try
                    ' Turn themes on for lorlaVel forms
                    Application.EnableVisualStyles()
                    Application.SetCompatibleTextRenderingDefault(False)
                Catch ex As Exception
                    Logger.LogException(LogCategory.Hook, ex, "InitializeTransactionHook")
                    ' SetCompatibleTextRenderingDefault throws InvalidOperationException once a
                    ' window exists; that case is only logged, while other errors also show a
                    ' message.
                    If Not TypeOf ex Is System.InvalidOperationException Then
                        RMSHelpers.DisplayMessageBox("lorlaVel Hook Initialization Error",
                                                     "lorlaVel was not notified on the first transaction - Windows Themes will not be applied to lorlaVel windows.",
                                                     MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End Try

                firstCall = False
            End If

            ' The disabled flag is rewritten on every call that reaches this check, so it follows
            ' the latest result. On a mismatch, the method returns before registration and before
            ' the time is logged.
            If Not IsDbVersionCurrent() Then
                RMSHelpers.HooksDisabledForDbVersion = True
                Return True
            Else
                RMSHelpers.HooksDisabledForDbVersion = False
            End If

            If Not RMS.Configuration.RMSConnectorSettings.Current.NoLoyaltyProcessing Then
                Dim result = CustomerView.RegisterConnector(Session.Register.Number.ToString)
                ' A failed registration turns loyalty processing off in the settings, which also
                ' skips registration and the customer search on later calls.
                If result <> DialogResult.OK Then
                    RMS.Configuration.RMSConnectorSettings.Current.NoLoyaltyProcessing = True
                End If
            End If

            If (Not RMS.Configuration.RMSConnectorSettings.Current.NoLoyaltyProcessing) AndAlso
               RMS.Configuration.RMSConnectorSettings.Current.ShowPOSConnectorOnInitializeTransaction Then

				ShowFindCustomer(False, False)

				HookUtils.CompletingTransaction = True
            End If

            LogProcessTime("InitializeTransactionHook", startTime)
        Catch ex As Exception
            Logger.LogException(LogCategory.Hook, ex, "InitializeTransactionHook")
            RMSHelpers.DisplayMessageBox("lorlaVel Hook Initialization Error", ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return True
    End Function
End Class
End Namespace
