' Shows a customer-lookup dialog for the current POS session and adds a toolbar button that turns
' loyalty processing on or off. Process builds the CustomerView, wires its events, and copies in
' the transaction's customer account and the cashier details. It then adds the button, shows the
' form through RMSHelpers.DisplayDialog and disposes it in the Finally block. The saved
' NoLoyaltyProcessing setting is the shared state: the click and ConfigurationChanged handlers
' change it, save it, and restyle the button to match, registering or unregistering the connector
' along the way.
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.POSConnector.Core
Imports System.Windows.Forms
Imports LorlaVel.POSConnector.RMS.Configuration

Namespace LorlaVel.RMSHooks
	Public Class POSConnectorHookImpl
		Inherits BaseHookImpl

		''' <summary>
		''' Created by AddOffLineButton during Process; both handlers restyle it, so they depend on
		''' it having been added first.
		''' </summary>
		Private btnOffLine As ToolStripButton

		''' <summary>
		''' Holds a form only while Process runs; the Finally block disposes it and resets it to
		''' Nothing.
		''' </summary>
		Private _customerViewForm As CustomerView = Nothing

		Public Sub New(ByVal session As Object)
			MyBase.New(session)
		End Sub

		Public Function Process() As Boolean
			Try
				_customerViewForm = New CustomerView(HookUtils.OrderProcessingService)

				AddHandler _customerViewForm.BeforeSelectCustomer, New BeforeSelectCustomerEventHandler(AddressOf BeforeCustomerChanged)
				AddHandler _customerViewForm.CustomerChanged, New CustomerChangedEventHandler(AddressOf CustomerChanged)
				_customerViewForm.AccountNumber = Session.Transaction.Customer.AccountNumber
				_customerViewForm.CashierName = Session.Cashier.Name
				_customerViewForm.CashierCode = Session.Cashier.Number
				AddHandler _customerViewForm.ConfigurationChanged, New ConfigurationChangedEventHandler(AddressOf ConfigurationChanged)
				AddOffLineButton(_customerViewForm)
				' Opens the form offline when the saved setting says loyalty processing is off,
				' matching the checked state AddOffLineButton gave the button.
				If RMSConnectorSettings.Current.NoLoyaltyProcessing Then
					_customerViewForm.SetOffLine(True)
				End If

				RMSHelpers.DisplayDialog(_customerViewForm)
			Finally
				' Runs even if setup or the dialog throws, so the form is released on every path
				' out of the Try.
				If (Not (_customerViewForm) Is Nothing) Then
					_customerViewForm.Dispose()
					_customerViewForm = Nothing
				End If
			End Try

			' Hands focus back to the host RMS window once the dialog is closed.
			RMSHelpers.SetFocusToRMS()

			Return Nothing
		End Function

		Private Sub btnOffLine_Click(ByVal sender As Object, ByVal e As System.EventArgs)
			Dim message As String
			Dim dialRes As DialogResult
			' Without privilege 9 the cashier only gets a message naming the action attempted, and
			' nothing changes.
			If Not Session.Cashier.HasPrivilege(9) Then
				If RMSConnectorSettings.Current.NoLoyaltyProcessing Then
					message = "RMS Manager rights are required to enable lorlaVel loyalty processing."
				Else
					message = "RMS Manager rights are required to disable lorlaVel loyalty processing."
				End If
				RMSHelpers.DisplayMessageBox(ShortConnectorTitle, message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				Return
			End If

			' Turning processing on needs a registered connector; any registration result other
			' than OK leaves the setting off. Turning it off unregisters the connector first.
			If RMSConnectorSettings.Current.NoLoyaltyProcessing Then
				If Not CustomerView.Registered Then
					dialRes = CustomerView.RegisterConnector(Session.Register.Number)
					If dialRes <> DialogResult.OK Then
						Return
					End If
				End If
			Else
				CustomerView.UnregisterConnector()
			End If

			' Flips and persists the setting; for example, True (offline) becomes False after a
			' successful registration.
			RMSConnectorSettings.Current.NoLoyaltyProcessing = Not RMSConnectorSettings.Current.NoLoyaltyProcessing
			RMSConnectorSettings.Current.Save()
			btnOffLine.Checked = RMSConnectorSettings.Current.NoLoyaltyProcessing
			' Shows "Enable" when processing is off or the connector is still unregistered.
			If RMSConnectorSettings.Current.NoLoyaltyProcessing OrElse Not CustomerView.Registered Then
				btnOffLine.Text = "Enable lorlaVel"
				btnOffLine.ForeColor = System.Drawing.Color.AntiqueWhite
			Else
				btnOffLine.Text = "Disable lorlaVel"
				btnOffLine.ForeColor = System.Drawing.Color.Black
			End If

			' Keeps the open form's offline mode in step with the saved setting.
			_customerViewForm.SetOffLine(RMSConnectorSettings.Current.NoLoyaltyProcessing)

		End Sub

		''' <summary>
		''' The initial text, colour and checked state come from the saved setting and use the same
		''' pairs the handlers apply later.
		''' </summary>
		Private Sub AddOffLineButton(ByVal frm As CustomerView)
			btnOffLine = New ToolStripButton
			btnOffLine.Alignment = ToolStripItemAlignment.Right
			btnOffLine.AutoSize = False
			btnOffLine.BackColor = System.Drawing.Color.Transparent
			btnOffLine.ForeColor = System.Drawing.SystemColors.ControlText
			btnOffLine.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
			btnOffLine.ImageTransparentColor = System.Drawing.Color.Magenta
			btnOffLine.Margin = New System.Windows.Forms.Padding(0)
			btnOffLine.Name = "btnOffLine"
			btnOffLine.Padding = New System.Windows.Forms.Padding(8, 4, 1, 4)
			btnOffLine.Size = New System.Drawing.Size(116, 40)
			btnOffLine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			btnOffLine.Visible = True
			AddHandler btnOffLine.Click, AddressOf btnOffLine_Click

			If RMSConnectorSettings.Current.NoLoyaltyProcessing Then
				btnOffLine.Text = "Enable lorlaVel"
				btnOffLine.ForeColor = System.Drawing.Color.AntiqueWhite
				btnOffLine.Checked = True
			Else
				btnOffLine.Text = "Disable lorlaVel"
				btnOffLine.ForeColor = System.Drawing.Color.Black
			End If

			frm.AddMenuItem(btnOffLine)
		End Sub

		''' <summary>
		''' Re-registers after a configuration change: OK turns processing on, and any other result
		''' turns it off; e.ConnectorOnline tells the raising form which outcome happened.
		''' </summary>
		Private Sub ConfigurationChanged(ByVal sender As Object, ByVal e As ConfigurationChangedEventArgs)
			CustomerView.UnregisterConnector()
			Dim newStatus As DialogResult = CustomerView.RegisterConnector(Session.Register.Number)
			If newStatus = System.Windows.Forms.DialogResult.OK Then
				RMSConnectorSettings.Current.NoLoyaltyProcessing = False
				RMSConnectorSettings.Current.Save()
				btnOffLine.Text = "Disable lorlaVel"
				btnOffLine.ForeColor = System.Drawing.Color.Black
				btnOffLine.Checked = False
				e.ConnectorOnline = True
			Else
				RMSConnectorSettings.Current.NoLoyaltyProcessing = True
				RMSConnectorSettings.Current.Save()
				btnOffLine.Text = "Enable lorlaVel"
				btnOffLine.ForeColor = System.Drawing.Color.AntiqueWhite
				btnOffLine.Checked = True
				e.ConnectorOnline = False
			End If
		End Sub

	End Class
End Namespace
