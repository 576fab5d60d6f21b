' Connects the LanbeLor module to the host's module administration. Install goes ahead only after
' the configuration dialog returns OK, and uninstall removes the module's POS buttons before the
' base uninstall runs. The context menu opens configuration and the customer-state list, and sets
' the machine-wide offline flag. SetCoreHooks and RemoveCoreHooks maintain the store-operations
' Hooks registry key, where each hook is a three-digit numbered subkey and a string Count value
' records how many are in use. Both rely on AddHook to write a single entry, and both rewrite
' Count when they finish.
Imports System
Imports System.Collections.Specialized
Imports System.Windows.Forms
Imports GARLAVEX.RetailFramework
Imports System.Reflection
Imports Microsoft.Win32
Imports System.EnterpriseServices.Internal
Imports GARLAVEX.Controls

Namespace LanbeLor

    Public Class HookAdmin
        Inherits ModuleAdmin

        Public Const RMSClientModuleName As String = "POS Enhancement Modules"

        Public Overrides ReadOnly Property ModuleName() As String
            Get
                Return RMSClientModuleName
            End Get
        End Property

        Public Overrides ReadOnly Property ModuleLayer() As VSFLayer
            Get
                Return VSFLayer.GARLAVEX
            End Get
        End Property
#Region "Public Overridable Methods"

        Public Overrides Sub InstallModule(ByVal updateFilemask As String, ByVal setupParms As System.Collections.Specialized.StringDictionary)

            ' Any result other than OK throws, so neither the assembly registration nor the base
            ' install runs.
            If Me.ShowConfigUI(Nothing) <> DialogResult.OK Then
                Throw New Exception("Unable to complete setup.  User canceled setup configuration UI.")
            Else

                Dim publish As Publish = New Publish()
                ' Registers this module's own assembly for COM through the EnterpriseServices
                ' Publish helper before the framework records the install.
                publish.RegisterAssembly(Me.GetType().Assembly.Location)
                MyBase.InstallModule(updateFilemask, Assembly.GetExecutingAssembly(), ModuleLocation.Option, setupParms)

            End If

        End Sub

        Public Overrides Sub UnInstallModule()
            ' An exception while removing buttons is discarded here, and Finally makes the base
            ' uninstall run regardless.
            Try
                Dim btnconfig As ButtonConfiguration = New ButtonConfiguration
                btnconfig.RemoveGARLAVEXButtons()

            Catch ex As Exception
            Finally
                MyBase.UnInstallModule()

            End Try

        End Sub

        Public Overrides Function ShowConfigUI(ByVal parent As Form) As DialogResult
            ' Using disposes the dialog on both return paths.
            Using dlg As RMSConfig = New RMSConfig()

                If parent Is Nothing Then
                    Return dlg.ShowDialog()
                End If

                Return dlg.ShowDialog(parent)
            End Using

        End Function
#End Region

        Public Overrides Function GetAdminContextMenu() As MenuItem
            Dim rmsMenu As MenuItem = New MenuItem("POS Enhancement Pack")
            rmsMenu.MenuItems.Add(New MenuItem("Configure...", AddressOf OnConfigureClick))
            rmsMenu.MenuItems.Add(New MenuItem("Configure Customer States...", AddressOf OnConfigureStatesClick))
            rmsMenu.MenuItems.Add(New MenuItem("Offline Mode...", AddressOf OnOfflineModeClick))

            Return rmsMenu
        End Function

        Private Sub OnOfflineModeClick(ByVal sender As Object, ByVal args As EventArgs)
            Dim result As DialogResult = MessageBox.Show("In Offline Mode, GARLAVEXRetail POS Connectors functionality is disabled.  This should only be used if the database is unavailable." & Environment.NewLine & Environment.NewLine & "Use GARLAVEXRetail POS Enhancement Module in Offline Mode?", _
                                        "RMS Connector Offline Mode", _
                                        MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Question, _
                                         MessageBoxDefaultButton.Button2)

            ' Any answer other than Yes writes False, so this one dialog both turns offline mode
            ' on and off; the default button is No.
            If result = DialogResult.Yes Then
                MachineConfig.Current.HookOfflineMode = True
            Else
                MachineConfig.Current.HookOfflineMode = False
            End If

        End Sub

        Private Sub OnConfigureClick(ByVal sender As Object, ByVal args As EventArgs)
            ' Open Connector configuration form.  
            Me.ShowConfigUI(Nothing)
        End Sub

        Private Sub OnConfigureStatesClick(ByVal sender As Object, ByVal args As EventArgs)

            Dim stateList As StateListForm = New StateListForm
            stateList.DisableSelect = True

            stateList.ShowDialog()

        End Sub

        Private Sub OnSetCoreHooks(ByVal sender As Object, ByVal args As EventArgs)
            SetCoreHooks()
        End Sub

        Private Sub OnClearCoreHooks(ByVal sender As Object, ByVal args As EventArgs)
            RemoveCoreHooks()
        End Sub

        ''' <summary>
        ''' Count is the slot number for the next new hook, and a missing value reads as 0. For
        ''' example, with Count "3" and none of these hooks present, they go to subkeys 003 through
        ''' 007 and Count becomes "8". A second run finds each hook by ObjectName and rewrites it in
        ''' place, so Count stays "8".
        ''' </summary>
        Public Shared Sub SetCoreHooks()
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Retail Management System\Store Operations\Hooks", True)
            Dim count As Integer = CInt(regKey.GetValue("Count"))

            If AddHook(regKey, count, "StartPOS Hook", "GARLAVEXRetail RMS Hooks", "7", "LanbeLor.StartPOSHook", "1") Then
                count += 1
            End If

            If AddHook(regKey, count, "PostTransaction Hook", "GARLAVEXRetail RMS Hooks", "0", "LanbeLor.PostTransactionHook", "1") Then
                count += 1
            End If

            If AddHook(regKey, count, "TenderEnd Hook", "GARLAVEXRetail RMS Hooks", "15", "LanbeLor.TenderEndHook", "1") Then
                count += 1
            End If

            If AddHook(regKey, count, "Tender Hook", "GARLAVEXRetail RMS Hooks", "2", "LanbeLor.TenderHook", "1") Then
                count += 1
            End If
            If AddHook(regKey, count, "PrintReceipt Hook", "GARLAVEXRetail RMS Hooks", "1", "LanbeLor.PrintReceiptHook", "1") Then
                count += 1
            End If
            ' Count is written back as a string, matching the CInt read above.
            regKey.SetValue("Count", CStr(count))
            regKey.Close()
        End Sub

        Public Shared Function RemoveCoreHooks() As Object
            RemoveHooks()
        End Function

        ''' <summary>
        ''' Returns True only when it created a subkey rather than updating a matching one; callers
        ''' use this to decide whether Count grows.
        ''' </summary>
        Private Shared Function AddHook(ByVal regKey As RegistryKey, ByVal hookNum As Integer, ByVal Name As String, ByVal Description As String, ByVal HookType As String, ByVal ObjectName As String, ByVal Parameter As String) As Boolean
            Dim hookIsNew As Boolean

            Dim hookRegKey As RegistryKey = Nothing
            ' An existing entry is found by non-empty ObjectName, so each hook object is registered
            ' once however often this runs.
            For Each keyName As String In regKey.GetSubKeyNames
                Dim tempKey As RegistryKey = regKey.OpenSubKey(keyName, True)
                ' A matching key stays open for the writes below and is closed there; keys that do
                ' not match are closed right away.
                If ObjectName <> "" AndAlso CStr(tempKey.GetValue("ObjectName", "")) = ObjectName Then
                    hookRegKey = tempKey
                    hookIsNew = False
                    Exit For
                End If
                tempKey.Close()
            Next
            If IsNothing(hookRegKey) Then
                ' The slot name is zero-padded to three digits, so 5 becomes "005". CreateSubKey
                ' opens the key if it already exists, so an occupied slot is overwritten.
                hookRegKey = regKey.CreateSubKey(hookNum.ToString("000"))
                hookIsNew = True
            End If

            With hookRegKey
                .SetValue("Caption", Name)
                .SetValue("Description", Description)
                .SetValue("HookType", HookType)
                .SetValue("ObjectName", ObjectName)
                .SetValue("Parameter", Parameter)
                .Close()
            End With

            Return hookIsNew
        End Function

        Private Shared Sub RemoveHooks()
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Retail Management System\Store Operations\Hooks", True)
            ' newCount starts from the stored Count rather than from the number of subkeys, and
            ' drops by one for each removed entry.
            Dim count As Integer = CInt(regKey.GetValue("Count"))

            ' destKeyNum is the next slot to fill with a kept entry; it advances only for entries
            ' that are not removed.
            Dim destKeyNum As Integer = 0
            Dim newCount As Integer = count
            ' Compacts the list: entries not owned by LanbeLor are copied down to the lowest free
            ' index so the rest stay contiguous from 000. For example, 000 other, 001 LanbeLor,
            ' 002 other leaves the values of 002 in 001 and Count one lower. Assumes numeric key
            ' names enumerated in ascending order.
            For Each keyName As String In regKey.GetSubKeyNames
                Dim orgRegKey As RegistryKey = regKey.OpenSubKey(keyName)
                Dim objectName As String = CStr(orgRegKey.GetValue("ObjectName", ""))

                ' The prefix match is case-sensitive and removes every hook whose object name
                ' starts with LanbeLor.
                If objectName.StartsWith("LanbeLor") Then
                    newCount -= 1
                Else
                    ' An entry already at its slot is left as is; nothing is copied until an
                    ' earlier entry has been removed.
                    If destKeyNum <> CInt(keyName) Then
                        ' The destination has a lower number than the current key, so it was
                        ' already enumerated and is opened for writing, not created.
                        Dim destRegKey As RegistryKey = regKey.OpenSubKey(destKeyNum.ToString("000"), True)
                        destRegKey.SetValue("Caption", orgRegKey.GetValue("Caption"))
                        destRegKey.SetValue("Description", orgRegKey.GetValue("Description"))
                        destRegKey.SetValue("HookType", orgRegKey.GetValue("HookType"))
                        destRegKey.SetValue("ObjectName", orgRegKey.GetValue("ObjectName"))
                        destRegKey.SetValue("Parameter", orgRegKey.GetValue("Parameter"))
                        destRegKey.Close()
                    End If
                    destKeyNum += 1
                End If
                orgRegKey.Close()
            Next

            regKey.SetValue("Count", CStr(newCount))

            ' Slots from destKeyNum up to 029 get blank entries. An empty ObjectName matches no
            ' subkey, so each call blanks its own slot.
            While destKeyNum <= 29
                ' Blank entries get HookType and Parameter "0". The True return is ignored here,
                ' so Count is unaffected.
                AddHook(regKey, destKeyNum, "", "", "0", "", "0")
                destKeyNum += 1
            End While
            regKey.Close()
        End Sub

    End Class

End Namespace
