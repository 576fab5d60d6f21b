' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use.
Imports System.Data
Imports MySqlConnector

Namespace LorlaVel.VSFramework.Base.Data
    ''' <summary>
    ''' One database transaction on a connection of its own: Complete commits it, Dispose without
    ''' Complete rolls it back. The session runs in sql_mode MSSQL without backslash escapes, so the
    ''' SQL Server statements of the callers ([names], INSERT [t] (...), doubled quotes) run as
    ''' written. Values given after the SQL are bound in order to @p0, @p1, ...
    ''' </summary>
    Public Class DataAccess
        Implements IDisposable

        Private ReadOnly _connection As MySqlConnection
        Private _transaction As MySqlTransaction

        Public Sub New(ByVal connectionString As String)
            Dim builder As New MySqlConnectionStringBuilder(connectionString)
            builder.NoBackslashEscapes = True
            _connection = New MySqlConnection(builder.ConnectionString)
            _connection.Open()
            Using command As New MySqlCommand("SET SESSION sql_mode = 'MSSQL,NO_BACKSLASH_ESCAPES'", _connection)
                command.ExecuteNonQuery()
            End Using
            _transaction = _connection.BeginTransaction()
        End Sub

        Private Function CreateCommand(ByVal sql As String, ByVal values As Object()) As MySqlCommand
            Dim command As New MySqlCommand(sql, _connection, _transaction)
            For i = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            Return command
        End Function

        ''' <summary>The first column of the first row; Nothing when there is no row.</summary>
        Public Function ExecuteScalar(ByVal sql As String, ByVal ParamArray values As Object()) As Object
            Using command = CreateCommand(sql, values)
                Return command.ExecuteScalar()
            End Using
        End Function

        ''' <summary>Runs a statement and returns the number of rows it changed.</summary>
        Public Function Execute(ByVal sql As String, ByVal ParamArray values As Object()) As Integer
            Using command = CreateCommand(sql, values)
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Public Function Read(ByVal sql As String, ByVal ParamArray values As Object()) As DataTable
            Dim table As New DataTable()
            Using command = CreateCommand(sql, values), reader = command.ExecuteReader()
                table.Load(reader)
            End Using
            Return table
        End Function

        Public Sub Complete()
            _transaction.Commit()
            _transaction = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If _transaction IsNot Nothing Then _transaction.Rollback()
            _transaction = Nothing
            _connection.Dispose()
        End Sub
    End Class
End Namespace
