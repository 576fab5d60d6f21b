' Configures which retail point-of-sale hook buttons are installed, through a form whose picture
' toggles track the choice in the InstalledHooks bit mask. Load reads the saved mask from the
' LocalMachine registry, and each toggle click sets or clears one flag and swaps its image. OK
' then removes the existing buttons and adds one button per selected hook. It also writes the new
' mask back to the same registry value, so the next Load shows the same choice. Load must run
' first, because OK rebuilds the buttons from whatever InstalledHooks holds.
Imports System.IO
Imports System.Data.SqlClient
Imports GARLAVEX.RetailFramework.Data

Namespace LanbeLor
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class RMSConfig

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Target of the hyperlink-type Director button added on OK.
    ''' </summary>
    Const directorURL As String = "https://director.example/c_home/client.aspx"
    ''' <summary>
    ''' Registry key under LocalMachine where InstallPOSStatusWindow stores the status page path.
    ''' </summary>
    Const RmsAppUserHive As String = "SOFTWARE\Microsoft\Retail Management System\Store Operations\POSUser\Display"
    Const RegKeyTransactionWebStatusFilename As String = "TransactionWebStatusFilename"
    ''' <summary>
    ''' Registry key holding the saved hook mask; Load and OK both open it with CreateSubKey, which
    ''' creates it if it does not exist.
    ''' </summary>
    Const RegKeySettings As String = "Software\GARLAVEXRetail\RMSEnhancementPack"
    Const RegValueHooks As String = "Hooks"

    ''' <summary>
    ''' Bit mask of the selected hooks, shared by Load, the five toggle handlers and OK.
    ''' </summary>
    Private InstalledHooks As HookList

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim site As New GARLAVEX.RetailFramework.Entities.Site

        ' The clear-all choice is confirmed again here as well as when the box is ticked;
        ' answering No leaves the form open with nothing changed.
        If ChkClearHooks.Checked Then
            If MessageBox.Show("You have chosen to remove all installed RMS Hooks." + Microsoft.VisualBasic.Chr(13) + _
                       "This may cause software from other manufacturers to stop working." + Chr(13) + _
                       "Are you sure you wish to do this?", "Confirm Installation", _
                       MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.No Then Exit Sub
        End If

        ' Writes the status page path independently of the button work below, so it takes effect
        ' even when no hook is selected.
        If Me.chkCustomWindow.Checked Then InstallPOSStatusWindow()

        ' Every selected hook is added again after the removal, so a hook that was deselected
        ' loses its button and a kept one is not duplicated.
        Dim configure As New ButtonConfiguration
        If ChkClearHooks.Checked Then
            configure.RemoveAllButtons()
        Else
            configure.RemoveGARLAVEXButtons()
        End If

        ' The mask is rebuilt from the five known flags only, so any other bits in InstalledHooks
        ' are not written back. For example, with Director and Shipping selected, two buttons are
        ' added and newHooks becomes Director Or Shipping.
        Dim newHooks As HookList = HookList.None
        Dim iconPath As String
        ' Director is the one hyperlink button; the other four use the Exci type, with a class
        ' name string in place of a URL.
        If (InstalledHooks And HookList.Director) = HookList.Director Then
            newHooks = newHooks Or HookList.Director
            iconPath = IO.Path.Combine(GARLAVEX.RetailFramework.MachineConfig.Current.GARLAVEXFolderPath, "ConfigFiles\GARLAVEXRetail.gif")
            configure.AddButton(GARLAVEX.RetailFramework.Entities.ButtonType.Hyper, _
                                "GARLAVEX Solutions Director", directorURL, iconPath)
        End If
        If (InstalledHooks And HookList.CustomerView) = HookList.CustomerView Then
            newHooks = newHooks Or HookList.CustomerView
            iconPath = IO.Path.Combine(GARLAVEX.RetailFramework.MachineConfig.Current.GARLAVEXFolderPath, "ConfigFiles\CustView.gif")
            configure.AddButton(GARLAVEX.RetailFramework.Entities.ButtonType.Exci, _
                                "Customer View", "LanbeLor.ClientAppHook", iconPath)

        End If
        If (InstalledHooks And HookList.Discounting) = HookList.Discounting Then
            newHooks = newHooks Or HookList.Discounting
            iconPath = IO.Path.Combine(GARLAVEX.RetailFramework.MachineConfig.Current.GARLAVEXFolderPath, "ConfigFiles\ApplyDiscounts.gif")
            configure.AddButton(GARLAVEX.RetailFramework.Entities.ButtonType.Exci, _
                                "Calculate Discounts", "LanbeLor.CalculateDiscountsHook", iconPath)
        End If
        If (InstalledHooks And HookList.GiftCards) = HookList.GiftCards Then
            newHooks = newHooks Or HookList.GiftCards
            iconPath = IO.Path.Combine(GARLAVEX.RetailFramework.MachineConfig.Current.GARLAVEXFolderPath, "ConfigFiles\GiftCards.gif")
            configure.AddButton(GARLAVEX.RetailFramework.Entities.ButtonType.Exci, _
                                "Gift Cards", "LanbeLor.GiftCardHook", iconPath)
        End If
        If (InstalledHooks And HookList.Shipping) = HookList.Shipping Then
            newHooks = newHooks Or HookList.Shipping
            iconPath = IO.Path.Combine(GARLAVEX.RetailFramework.MachineConfig.Current.GARLAVEXFolderPath, "ConfigFiles\Shipping.gif")
            configure.AddButton(GARLAVEX.RetailFramework.Entities.ButtonType.Exci, _
                                "Shipping", "LanbeLor.ShippingHook", iconPath)
        End If

        ' Stored as an Integer so Load can cast the value straight back to HookList; writing under
        ' LocalMachine needs administrative rights.
        Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(RegKeySettings)
        reg.SetValue(RegValueHooks, CInt(newHooks))
        reg.Close()

        ' Setting DialogResult to OK tells the caller that the configuration was saved; the early
        ' Exit Sub path never reaches this line.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    Private Sub InstallPOSStatusWindow()
        ' The status page is expected in the client config folder; only its path is written, and
        ' the file itself is not created here.
        Dim status As String = io.Path.Combine(GARLAVEX.RetailFramework.MachineConfig.Current.ClientConfigPath, "status.htm")
        Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(RmsAppUserHive)
        reg.SetValue(RegKeyTransactionWebStatusFilename, status)
        reg.Close()
    End Sub

    Private Sub RMSConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim savedHooks As Object
        ' A registry failure is reported and the form opens with OK disabled, since InstalledHooks
        ' may not hold the saved choice and OK would save it and remove the module buttons.
        Try
            Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(RegKeySettings)
            ' GetValue returns Nothing when the value has never been saved, so a fresh install
            ' falls through to the default below.
            savedHooks = reg.GetValue(RegValueHooks)
            ' Default selection when nothing is saved: all five hooks are selected.
            InstalledHooks = HookList.Director + HookList.Discounting + HookList.CustomerView + HookList.GiftCards + HookList.Shipping
            If reg.GetValue(RegValueHooks) IsNot Nothing Then InstalledHooks = CType(savedHooks, HookList)
            reg.Close()

            ' Each selected flag sets the checked image; unselected toggles keep their designer
            ' image.
            If (InstalledHooks And HookList.Director) = HookList.Director Then
                Me.chkDirector.Image = My.Resources.Director_Checked
            End If
            If (InstalledHooks And HookList.CustomerView) = HookList.CustomerView Then
                Me.chkCustomerView.Image = My.Resources.CustomerView_Checked
            End If
            If (InstalledHooks And HookList.Discounting) = HookList.Discounting Then
                Me.chkDiscounts.Image = My.Resources.Discounts_Checked
            End If
            If (InstalledHooks And HookList.GiftCards) = HookList.GiftCards Then
                Me.chkGiftCards.Image = My.Resources.GiftCards_Checked
            End If
            If (InstalledHooks And HookList.Shipping) = HookList.Shipping Then
                Me.chkShipping.Image = My.Resources.Shipping_Checked
            End If

        Catch ex As Exception
            MessageBox.Show("The saved configuration could not be read: " & ex.Message, "GARLAVEXRetail RMS Configuration", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            btnOK.Enabled = False
        End Try
    End Sub

    Private Sub chkDirector_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDirector.Click
        ' Testing the flag before subtracting or adding it makes the arithmetic act as clearing or
        ' setting that single flag. Without the test, a repeated add would carry into another bit.
        If (InstalledHooks And HookList.Director) = HookList.Director Then
            InstalledHooks = InstalledHooks - HookList.Director
            Me.chkDirector.Image = My.Resources.Director_Unchecked
        Else
            InstalledHooks = InstalledHooks + HookList.Director
            Me.chkDirector.Image = My.Resources.Director_Checked
        End If
    End Sub

    Private Sub chkDiscounts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDiscounts.Click
        ' Same toggle as Director, for the Discounting flag and its images.
        If (InstalledHooks And HookList.Discounting) = HookList.Discounting Then
            InstalledHooks = InstalledHooks - HookList.Discounting
            Me.chkDiscounts.Image = My.Resources.Discounts_Unchecked
        Else
            InstalledHooks = InstalledHooks + HookList.Discounting
            Me.chkDiscounts.Image = My.Resources.Discounts_Checked
        End If
    End Sub

    Private Sub chkCustomerView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustomerView.Click
        ' Same toggle as Director, for the CustomerView flag and its images.
        If (InstalledHooks And HookList.CustomerView) = HookList.CustomerView Then
            InstalledHooks = InstalledHooks - HookList.CustomerView
            Me.chkCustomerView.Image = My.Resources.CustomerView_Unchecked
        Else
            InstalledHooks = InstalledHooks + HookList.CustomerView
            Me.chkCustomerView.Image = My.Resources.CustomerView_Checked
        End If
    End Sub

    Private Sub chkGiftCards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGiftCards.Click
        ' Same toggle as Director, for the GiftCards flag and its images.
        If (InstalledHooks And HookList.GiftCards) = HookList.GiftCards Then
            InstalledHooks = InstalledHooks - HookList.GiftCards
            Me.chkGiftCards.Image = My.Resources.GiftCards_Unchecked
        Else
            InstalledHooks = InstalledHooks + HookList.GiftCards
            Me.chkGiftCards.Image = My.Resources.GiftCards_Checked
        End If
    End Sub

    Private Sub chkShipping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShipping.Click
        ' Same toggle as Director, for the Shipping flag and its images.
        If (InstalledHooks And HookList.Shipping) = HookList.Shipping Then
            InstalledHooks = InstalledHooks - HookList.Shipping
            Me.chkShipping.Image = My.Resources.Shipping_Unchecked
        Else
            InstalledHooks = InstalledHooks + HookList.Shipping
            Me.chkShipping.Image = My.Resources.Shipping_Checked
        End If
    End Sub

    Private Sub ChkClearHooks_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkClearHooks.CheckedChanged
        If ChkClearHooks.Checked = True Then
            Dim result As DialogResult
            ' No is the default button, so pressing Enter keeps the other vendors' hooks.
            result = MessageBox.Show("This will remove all RMS Hooks, including hooks for add-ins from other vendors.  Add-ins may not function correctly when hooks are removed." & Environment.NewLine & Environment.NewLine & "Are you sure you want to remove all RMS Hooks?", _
                "GARLAVEXRetail RMS Configuration", MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                MessageBoxDefaultButton.Button2)
            If result = Windows.Forms.DialogResult.No Then
                ChkClearHooks.Checked = False
            End If
        End If
    End Sub
End Class
End Namespace
