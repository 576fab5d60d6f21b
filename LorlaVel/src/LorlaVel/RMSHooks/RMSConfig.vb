' Form that lets the user choose which point-of-sale buttons and hooks to install, and writes that
' choice to the registry. On load it reads a bitmask of installed options from HKEY_LOCAL_MACHINE
' and ticks the matching boxes. On OK it clears existing buttons, adds one button per ticked box,
' sets or removes the core hooks and saves the rebuilt bitmask. The InstalledHooks field carries
' the loaded bitmask from load to OK, which is why OK is disabled when loading fails. Gift card
' options live in HookUserSettings, and the Advanced dialog edits two of them.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.IO
Imports Microsoft.Win32

Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.Entities

Namespace LorlaVel.RMSHooks
Public Class RMSConfig
	''' <summary>
	''' Target of the Director hyperlink button added in btnOK_Click.
	''' </summary>
	Private Const directorURL As String = "https://director.example"

    ''' <summary>
    ''' Opened under HKEY_LOCAL_MACHINE by InstallPOSStatusWindow, which writes the status page path
    ''' to the value named below.
    ''' </summary>
    Private Const RmsAppUserHive As String = "SOFTWARE\Microsoft\Retail Management System\Store Operations\POSUser\Display"
    Private Const RegKeyTransactionWebStatusFilename As String = "TransactionWebStatusFilename"


    ''' <summary>
    ''' Opened under HKEY_LOCAL_MACHINE; its Hooks value holds the HookList bitmask as an integer.
    ''' </summary>
    Private Const RegKeySettings As String = "Software\GARLAVEXRetail\RMSEnhancementPack"
    Private Const RegValueHooks As String = "Hooks"
    ''' <summary>
    ''' Bitmask filled in by RMSConfig_Load and read by btnOK_Click for the gift card bit.
    ''' </summary>
    Private InstalledHooks As HookList

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim appPath As String
        Dim config As ButtonConfiguration
        ' Keeps the loaded gift-card bit (no box sets it) and collects only the ticked options, so
        ' an unticked option has its bit cleared in the saved value.
        Dim hooks As HookList = InstalledHooks And HookList.GiftCards

        'Before we continue make sure they understand what they are doing!
        If Me.ChkClearHooks.Checked Then
            ' This is the second confirmation, after the one in ChkClearHooks_CheckedChanged;
            ' answering No here exits before any button, hook or registry value is changed.
            If MessageBox.Show("You have chosen to remove all installed RMS Hooks." & Chr(13) & _
                "This may cause software from other manufacturers to stop working." & Chr(13) & _
                "Are you sure you wish to do this?", "Confirm Installation", _
                MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
        End If

        If chkCustomWindow.Checked Then
            ' Only ever writes the status page path; leaving the box unticked does not remove a
            ' path written earlier.
            Call InstallPOSStatusWindow()
        End If

        config = New ButtonConfiguration

        'Remove current LorlaVel/GARLAVEX hooks.
        If Me.ChkClearHooks.Checked Then
            ' Clearing runs before any AddButton call, so the only buttons this method adds are
            ' those for the boxes ticked now.
            config.RemoveAllButtons()
        Else
            config.RemoveEVTButtons()
        End If

        If Me.cbLorlaVelHooks.Checked Then
            HookAdmin.SetCoreHooks()
        Else
            HookAdmin.RemoveCoreHooks()
        End If

        'Build image file path for buttons
        appPath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim imagePath As String

        If Me.cbDirector.Checked Then
            ' Worked example: loaded GiftCards and Director, user unticks Director and ticks
            ' Shipping, so the saved value is GiftCards Or Shipping.
            hooks = hooks Or HookList.Director
            imagePath = Path.Combine(appPath, "Images\lorlavel-director.gif")
            config.AddButton(ButtonType.HyperLink, "lorlaVel Director", directorURL, imagePath)
        End If

        If Me.cbCustomerView.Checked Then
            hooks = hooks Or HookList.CustomerView
            imagePath = Path.Combine(appPath, "Images\view-customer.gif")
            config.AddButton(ButtonType.Hook, "Customer View", "LorlaVel.RMSComHooks.POSConnectorHook", imagePath)
        End If

        If Me.cbDiscounts.Checked Then
            hooks = hooks Or HookList.Discounting
            imagePath = Path.Combine(appPath, "Images\preview-discount.gif")
            config.AddButton(ButtonType.Hook, "Calculate Discounts", "LorlaVel.RMSComHooks.CalculateDiscountsHook", imagePath)
        End If


        If Me.cbShipping.Checked Then
            hooks = hooks Or HookList.Shipping
            imagePath = Path.Combine(appPath, "Images\ship-order.gif")
            config.AddButton(ButtonType.Hook, "Shipping", "LorlaVel.RMSComHooks.ShippingHook", imagePath)
        End If

        If Me.cbEmailRegistration.Checked Then
            hooks = hooks Or HookList.EmailRegistration
            imagePath = Path.Combine(appPath, "Images\email-registration.gif")
            config.AddButton(ButtonType.Hook, "Email Registration", "LorlaVel.RMSComHooks.EmailRegistrationHook", imagePath)
        End If


        If Me.cbLoyaltyTender.Checked Then
            hooks = hooks Or HookList.LoyaltyTender
            imagePath = Path.Combine(appPath, "Images\loyalty-tender.gif")
            config.AddButton(ButtonType.Hook, "Loyalty Tender", "LorlaVel.RMSComHooks.LoyaltyTenderHook", imagePath)
        End If

        ' CreateSubKey opens the key, or creates it when missing, with write access.
        Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey(RegKeySettings)
        ' CInt makes the value an integer, which RMSConfig_Load casts back to HookList.
        key.SetValue(RegValueHooks, CInt(hooks))
        key.Close()

        'Remember gift card support.
        HookUserSettings.Current.EnableGiftCardSupport = (InstalledHooks And HookList.GiftCards) = HookList.GiftCards
        ' Saving after setting the flag persists the gift card choice together with the hook
        ' bitmask.
        HookUserSettings.Current.Save()

        ' Setting DialogResult lets a caller using ShowDialog tell OK apart from Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Install the custom RMS Status Window (images/status.htm) QAS-19734, QAS-19399
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InstallPOSStatusWindow()
        Dim rmsStatusFile As String
        Dim rk As RegistryKey

        ' The page is expected in an Images folder beside the running assembly.
        rmsStatusFile = Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "Images\status.htm")

        'Set the registry
        ' Written under HKEY_LOCAL_MACHINE, so it applies machine-wide.
        rk = Registry.LocalMachine.CreateSubKey(RmsAppUserHive)
        rk.SetValue(RegKeyTransactionWebStatusFilename, rmsStatusFile)
        rk.Close()
    End Sub

    Private Sub RMSConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

		Try
			Dim value As Object

			' CreateSubKey needs write access to HKEY_LOCAL_MACHINE even though this method only
			' reads; if that fails, the Catch block runs.
			Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey(RegKeySettings)
			value = key.GetValue(RegValueHooks)

			' Default used when no Hooks value has been saved. It sets gift cards but neither
			' LoyaltyTender nor EmailRegistration, so those two boxes start unticked.
			Me.InstalledHooks = HookList.Director Or HookList.Discounting Or HookList.CustomerView Or HookList.GiftCards Or HookList.Shipping

			If key.GetValue(RegValueHooks) IsNot Nothing Then
				' The stored integer is cast straight to HookList, so bits left over from earlier
				' saves are kept.
				Me.InstalledHooks = CType(value, HookList)
			End If
			key.Close()

			' Boxes start unticked in the designer and are only ever ticked here, never cleared.
			If (Me.InstalledHooks And HookList.Director) = HookList.Director Then
				Me.cbDirector.Checked = True
			End If

			If (Me.InstalledHooks And HookList.CustomerView) = HookList.CustomerView Then
				Me.cbCustomerView.Checked = True
			End If

			If (Me.InstalledHooks And HookList.Discounting) = HookList.Discounting Then
				Me.cbDiscounts.Checked = True
			End If

			If (Me.InstalledHooks And HookList.Shipping) = HookList.Shipping Then
				Me.cbShipping.Checked = True
			End If

			If (Me.InstalledHooks And HookList.LoyaltyTender) = HookList.LoyaltyTender Then
				Me.cbLoyaltyTender.Checked = True
			End If

			If (Me.InstalledHooks And HookList.EmailRegistration) = HookList.EmailRegistration Then
				Me.cbEmailRegistration.Checked = True
			End If
		Catch ex As Exception
			' Without the saved choice, OK would save unticked boxes and remove the buttons and
			' hooks installed before, so it is disabled.
			MessageBox.Show("The saved configuration could not be read: " & ex.Message, "lorlaVel POS Connector for RMS", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			' Cancel still works, and Advanced still saves its own settings.
			Me.btnOK.Enabled = False
		End Try

    End Sub

	Private Sub ChkClearHooks_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkClearHooks.CheckedChanged
		If Me.ChkClearHooks.Checked Then
			' The default button is No, so pressing Enter cancels the clearing.
			Dim userAnswer As System.Windows.Forms.DialogResult = MessageBox.Show("This will remove all RMS Hooks, including hooks for add-ins from other vendors.  Add-ins may not function correctly when hooks are removed." & Environment.NewLine & Environment.NewLine & "Are you sure you want to remove all RMS Hooks?", "lorlaVel POS Connector for RMS", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Windows.Forms.MessageBoxDefaultButton.Button2)

			If userAnswer = Windows.Forms.DialogResult.No Then
				' Unchecking raises this handler again, but Checked is then False, so no second
				' prompt appears.
				ChkClearHooks.Checked = False
			End If
		End If
	End Sub

	Private Sub btnAdvanced_Click(sender As Object, e As EventArgs) Handles btnAdvanced.Click
		' Declared outside the Try so that the Finally block can dispose the dialog even when the
		' constructor or ShowDialog throws.
		Dim settings As AdvancedRMSConfig = Nothing

		Try
			settings = New AdvancedRMSConfig()
			settings.EnableMultipleGiftCards = HookUserSettings.Current.EnableMultipleGiftCards
			' EnableManagerUI on the dialog maps to EnableGiftCardUI in the saved settings.
			settings.EnableManagerUI = HookUserSettings.Current.EnableGiftCardUI
			Dim result As DialogResult = settings.ShowDialog(Me)

			' The settings are written back and saved only on OK; any other result leaves them
			' unchanged.
			If result = Windows.Forms.DialogResult.OK Then
				HookUserSettings.Current.EnableMultipleGiftCards = settings.EnableMultipleGiftCards
				HookUserSettings.Current.EnableGiftCardUI = settings.EnableManagerUI
				HookUserSettings.Current.Save()
			End If
		Finally

			If settings IsNot Nothing Then
				settings.Dispose()
			End If
		End Try
	End Sub

	Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		' Closes without touching the registry, buttons, hooks or HookUserSettings.
		Me.Close()
	End Sub

	Private Sub chkCustomWindow_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomWindow.CheckedChanged

	End Sub
End Class
End Namespace
