' Part of the small working replacement for the maker's LorlaVel.VSFramework library, written for
' this repository from what its callers use.
Namespace LorlaVel.VSFramework.Helpers
    ''' <summary>A card read from a swipe: track 1 (%B number ^ name ^ ...) or track 2 (; number = ...), or a typed number.</summary>
    Public Class FinancialCard
        Public ReadOnly Property CardNumber As String

        Public Sub New(ByVal rawTrack As String)
            Dim track = rawTrack.Trim()
            If track.StartsWith("%B") Then
                CardNumber = track.Substring(2).Split("^"c)(0)
            ElseIf track.StartsWith(";") Then
                CardNumber = track.Substring(1).Split("="c, "?"c)(0)
            Else
                CardNumber = track
            End If
        End Sub
    End Class
End Namespace
