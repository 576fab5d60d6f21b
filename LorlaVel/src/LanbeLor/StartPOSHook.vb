Imports System.Reflection
Imports System.Windows.Forms
Imports GARLAVEX.RetailFramework.Logging
Imports System.Runtime.InteropServices
Imports GARLAVEX.RetailFramework
Imports GARLAVEX.RetailFramework.Entities
Imports Microsoft.Win32

Namespace LanbeLor
''' <summary>
''' The ProgId and Guid let COM clients create this class by name or by class id, so changing either
''' breaks clients already bound to the old values.
''' </summary>
<ProgId("LanbeLor.StartPOSHook")> _
<Guid("EA843B8E-179D-4f3e-92BA-34C803B97DD3")> _
<ComVisible(True)> _
Public Class StartPOSHook

#Region " Interface "
    ''' <summary>
    ''' The session is late-bound as Object, so session.Register.ID is resolved at run time rather
    ''' than checked at compile time.
    ''' </summary>
    Public Function Process(ByVal session As Object) As Boolean

        Try

            ' Enable XP Styles (if no manifest)
            Application.EnableVisualStyles()

            ' Use GDI (TextRenderer) for text rendering
            Application.SetCompatibleTextRenderingDefault(False)

            ' Finds the device whose external id matches the register ID after CInt conversion; a
            ' non-numeric ID throws and is handled by the Catch below.
            Dim device As SiteDevice = DB.EntityContext(Of SiteDevice).LoadByExternalId("ExternalId", CInt(session.Register.ID))

            If device IsNot Nothing Then
                ' Stamps the device with this assembly's version and the host OS version string,
                ' then saves it.
                device.Software = New BusinessTypes.BusinessString(Me.GetType().Assembly.GetName().Version.ToString())
                device.OperatingSystem = New BusinessTypes.BusinessString(System.Environment.OSVersion.VersionString)
                DB.EntityContext2.Save(device)
            Else
                ' A register with no matching device is only logged as a warning and is not
                ' created.
                Logger.LogWarning(LogCategory.Hardware, _
                             "RMSHooks.StartPOSHook", _
                             "Unable to update device entity for register #{0}.  Device not found in database.", _
                             CInt(session.Register.ID))
            End If
        Catch ex As Exception
            Logger.LogException(LogCategory.Hardware, _
                               ex, _
                               "Unable to update device entity for register #{0}", _
                               CInt(session.Register.ID))

        End Try

        ' Returns True whether or not the device update succeeded, so failures appear only in the
        ' log.
        Return True
    End Function
#End Region

 
End Class
End Namespace
