' Holds an in-memory list of RMS buttons, read from the database ordered by sequence number. Every
' delete and save is mirrored to the database through the entity mapper, so the list and the
' stored rows stay in step. Buttons can be removed by matching their command text, removed all at
' once, or appended with the next sequence number after the last listed button.
Imports LorlaVel.VSFramework
Imports LorlaVel.VSFramework.Entities
Imports LorlaVel.VSFramework.Mapper

Namespace LorlaVel.RMSHooks
Public Class ButtonConfiguration

    ''' <summary>
    ''' The list is loaded in SequenceNumber order, and AddButton numbers new buttons from whichever
    ''' item is last.
    ''' </summary>
    Private buttons As List(Of RMSButton)

    Public Sub New()
        Dim button As New RMSButton
        buttons = DBEntityMapper.GetMapper(Of RMSButton).GetAll(Of RMSButton)("SequenceNumber")
    End Sub

    Public Sub RemoveEVTButtons()

        Dim button As New RMSButton
        Dim mapper As DBEntityMapper = DBEntityMapper.GetMapper(Of RMSButton)
        Dim command As String
        ' Walks a copy, since a deleted button leaves the list too.
        For Each Item As RMSButton In buttons.ToArray()

            ' The command is lowercased so the matches below ignore case. A web command matches
            ' when it uses http or https and mentions lorlavel.com, or is RMSConfig's Director link.
            command = Item.Command.ToLower
            If command.Contains("evtretail") _
            Or command.Contains("lanbelor") _
            Or command.Contains("lorlavel.rmshooks") _
            Or command.Contains("lorlavel.rmscomhooks") _
            Or ((command.Contains("http://") Or command.Contains("https://")) And command.Contains("lorlavel.com")) _
            Or command = "https://director.example" Then
                mapper.DeleteEntity(Item, False)
                buttons.Remove(Item)
            End If

        Next

    End Sub

    Public Sub RemoveAllButtons()
        Dim button As New RMSButton
        Dim mapper As DBEntityMapper = DBEntityMapper.GetMapper(Of RMSButton)

        For Each Item As RMSButton In buttons
            mapper.DeleteEntity(Item, False)
        Next
        ' The list is emptied only after the loop, because removing items while iterating the same
        ' list would break the For Each.
        buttons.Clear()

    End Sub

    Public Sub AddButton(ByVal type As ButtonType, ByVal title As String, ByVal url As String, ByVal imagePath As String)

        Dim sequence As Integer = 0
        If buttons.Count > 0 Then
            ' For example, if the last button's sequence is 7, the new button gets 8, while an
            ' empty list starts at 0.
            sequence = buttons(buttons.Count - 1).SequenceNumber + 1
        End If

        Dim button As RMSButton = RMSButton.CreateRMSButton(sequence, url, title, imagePath)
        button.Type = type
        DBEntityMapper.GetMapper(Of RMSButton).Save(button)
        buttons.Add(button)

    End Sub

End Class
End Namespace
