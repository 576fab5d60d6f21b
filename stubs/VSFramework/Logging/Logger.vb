' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use.
Imports System.IO
Imports LorlaVel.VSFramework.Base.Configuration

Namespace LorlaVel.VSFramework.Logging
    Public Enum LogCategory
        None
        [Error]
        Hook
        ''' <summary>The connector's calls to the central service.</summary>
        XPOC
    End Enum

    ''' <summary>Appends one line per entry (time, category, source, text) to POSConnector.log in the machine settings folder.</summary>
    Public NotInheritable Class Logger
        Private Shared ReadOnly _lock As New Object

        Public Shared ReadOnly Property FileName As String
            Get
                Return Path.Combine(Settings.Folder(Settings.Level.Machine), "POSConnector.log")
            End Get
        End Property

        Public Shared Sub LogException(ByVal category As LogCategory, ByVal ex As Exception, ByVal source As String)
            Write(category, source, ex.ToString())
        End Sub

        Public Shared Sub LogTrace(ByVal category As LogCategory, ByVal source As String, ByVal message As String)
            Write(category, source, message)
        End Sub

        Private Shared Sub Write(ByVal category As LogCategory, ByVal source As String, ByVal text As String)
            SyncLock _lock
                Directory.CreateDirectory(Path.GetDirectoryName(FileName))
                File.AppendAllText(FileName, String.Format("{0:yyyy-MM-dd HH:mm:ss.fff}" & vbTab & "{1}" & vbTab & "{2}" & vbTab & "{3}" & Environment.NewLine, DateTime.Now, category, source, text))
            End SyncLock
        End Sub
    End Class
End Namespace
