' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use.
Imports LorlaVel.VSFramework.Mapper

Namespace LorlaVel.VSFramework.Entities
    ''' <summary>What a POS button runs: a hook's ProgId, or a URL to open.</summary>
    Public Enum ButtonType
        Hook = 0
        HyperLink = 1
    End Enum

    ''' <summary>A custom button of the POS toolbar (RMS table POSButton).</summary>
    <DBTable("POSButton")>
    Public Class RMSButton
        Public Property ID As Integer
        Public Property SequenceNumber As Integer
        Public Property Caption As String
        Public Property Command As String
        Public Property Type As ButtonType
        Public Property ImagePath As String

        Public Shared Function CreateRMSButton(ByVal sequence As Integer, ByVal command As String, ByVal caption As String, ByVal imagePath As String) As RMSButton
            Return New RMSButton With {.SequenceNumber = sequence, .Command = command, .Caption = caption, .ImagePath = imagePath}
        End Function
    End Class
End Namespace
