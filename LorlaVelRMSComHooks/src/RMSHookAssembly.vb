' Locates and caches two companion assemblies, RMSHooks.dll and POSConnector.RMS.dll, whose types
' the hook wrappers instantiate. Each assembly is loaded with LoadFrom from the folder that holds
' this assembly on the first request. Every later call returns it from a shared field.
Imports System.IO
Imports System.Reflection

Public Class RMSHookAssembly

    Private Shared _hookAssembly As System.Reflection.Assembly
    Private Shared _connectorAssembly As System.Reflection.Assembly

    Public Shared Function GetHookAssembly() As System.Reflection.Assembly
        If _hookAssembly Is Nothing Then
            ' The path is built from this assembly's location, not from the working directory.
            Dim hookAssemblyPath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "RMSHooks.dll")

            Try
                ' A missing file throws and leaves the field Nothing, so the next call tries
                ' loading again.
                _hookAssembly = System.Reflection.Assembly.LoadFrom(hookAssemblyPath)
            Catch ex As FileNotFoundException
                Throw

            Catch ex As Exception
                Throw
            End Try
        End If

        Return _hookAssembly
    End Function

    Public Shared Function GetConnectorAssembly() As System.Reflection.Assembly
        If _connectorAssembly Is Nothing Then
            ' This load is independent of the hook library, so a failure here does not affect it.
            Dim connectorAssemblyPath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "POSConnector.RMS.dll")
            Try
                _connectorAssembly = System.Reflection.Assembly.LoadFrom(connectorAssemblyPath)
            Catch ex As FileNotFoundException
                Throw

            Catch ex As Exception
                Throw
            End Try
        End If

        Return _connectorAssembly
    End Function

End Class
