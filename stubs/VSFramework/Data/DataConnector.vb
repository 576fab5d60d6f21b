' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use.
Imports LorlaVel.VSFramework.Base.Configuration
Imports LorlaVel.VSFramework.Base.Data

Namespace LorlaVel.VSFramework.Data
    ''' <summary>The RMS database connection, from the machine setting DatabaseSettings.ConnectionString.</summary>
    Public Class DataConnector
        Public Shared ReadOnly Property Current As New DataConnector()
        Public ReadOnly Property DataAccessFactory As New DataAccessFactory()
    End Class

    Public Class DataAccessFactory
        ''' <summary>A new connection with its own transaction (see DataAccess).</summary>
        Public Function Create() As DataAccess
            Return New DataAccess(New DatabaseSettings().ConnectionString)
        End Function
    End Class

    ''' <summary>Machine settings file DatabaseSettings.xml, key ConnectionString (MySqlConnector syntax).</summary>
    Public Class DatabaseSettings
        Inherits Settings

        ''' <summary>The database that stubs/db/start runs.</summary>
        Public Const DefaultConnectionString As String = "Server=127.0.0.1;Port=3307;Database=rms;User ID=rms;Password=rms"

        Public Sub New()
            MyBase.New(Level.Machine)
            Load()
        End Sub

        Public ReadOnly Property ConnectionString As String
            Get
                Return CStr(GetValue("ConnectionString", DefaultConnectionString))
            End Get
        End Property
    End Class
End Namespace
